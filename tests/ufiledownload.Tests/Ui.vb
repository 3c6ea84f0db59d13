Imports System.IO
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test as the program's own UI thread would: an STA thread with a Windows Forms
''' synchronization context, its My.Forms default instances, and a fresh working folder.
''' </summary>
Friend Module Ui
    Public ReadOnly Stubs As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs"))
    Public ReadOnly Desktop As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
    Private ReadOnly work As New Concurrent.BlockingCollection(Of Action)
    Private uiThread As Thread
    Private ReadOnly uiEnded As New ManualResetEvent(False)
    Private uiFailure As Exception

    ''' <summary>
    ''' libgdiplus opens the display and closes it again before Windows Forms opens its own; when that
    ''' was the only client, Xvfb resets itself and drops the connection that Windows Forms opens during
    ''' the reset. The tests hold a connection of their own open, so the display never resets under them.
    ''' </summary>
    Private Declare Function XOpenDisplay Lib "libX11" (name As IntPtr) As IntPtr

    ''' <summary>
    ''' Runs body on the one UI thread (Mono's Windows Forms posts to the first thread that used it)
    ''' in a new empty working folder, which it hands to body.
    ''' </summary>
    Public Sub Run(body As Action(Of String))
        If uiThread Is Nothing Then
            XOpenDisplay(IntPtr.Zero)
            uiThread = New Thread(Sub()
                                      Try
                                          SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
                                          For Each item In work.GetConsumingEnumerable()
                                              item()
                                          Next
                                      Catch ex As Exception
                                          uiFailure = ex
                                      Finally
                                          uiEnded.Set()
                                      End Try
                                  End Sub) With {.IsBackground = True}
            uiThread.SetApartmentState(ApartmentState.STA)
            uiThread.Start()
        End If
        Dim folder = Path.Combine(Path.GetTempPath(), "ufiledownload-test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Environment.CurrentDirectory = folder
        Dim failure As Exception = Nothing
        Using done As New ManualResetEventSlim()
            work.Add(Sub()
                         Try
                             body(folder)
                         Catch ex As Exception
                             failure = ex
                         End Try
                         done.Set()
                     End Sub)
            Select Case WaitHandle.WaitAny({done.WaitHandle, uiEnded}, TimeSpan.FromMinutes(1))
                Case 1
                    Throw New InvalidOperationException("The UI thread ended before the test could run on it.", uiFailure)
                Case WaitHandle.WaitTimeout
                    Throw New TimeoutException("The test did not end on the UI thread within a minute.")
            End Select
        End Using
        If failure IsNot Nothing Then Throw New TargetInvocationException(failure)
    End Sub

    ''' <summary>Pumps the UI thread's messages until condition holds; False after the timeout.</summary>
    Public Function PumpUntil(condition As Func(Of Boolean), Optional seconds As Integer = 20) As Boolean
        Dim deadline = DateTime.Now.AddSeconds(seconds)
        Do Until condition()
            If DateTime.Now > deadline Then Return False
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Runs show while a timer reads the text of each message box that opens and closes it, then
    ''' pumps until at least one has come; returns their texts.
    ''' </summary>
    Public Function AnswerMessageBoxes(show As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim textField = GetType(MessageBox).GetNestedType("MessageBoxForm", BindingFlags.NonPublic).GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Using timer As New Windows.Forms.Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                           texts.Add(CStr(textField.GetValue(box)))
                                           box.Close()
                                       Next
                                   End Sub
            timer.Start()
            show()
            PumpUntil(Function() texts.Count > 0)
        End Using
        Return texts
    End Function

    ''' <summary>Raises a control's event as a user would, through its protected On&lt;name&gt; method.</summary>
    Public Sub Raise(control As Control, eventName As String, args As EventArgs)
        GetType(Control).GetMethod("On" & eventName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {args})
    End Sub
End Module
