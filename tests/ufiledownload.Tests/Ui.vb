Imports System.IO
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test as the program's own UI thread would: an STA thread with a Windows Forms
''' synchronization context, its own My.Forms default instances, and a fresh working folder.
''' </summary>
Friend Module Ui
    Public ReadOnly Stubs As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs"))
    Public ReadOnly Desktop As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)

    ''' <summary>Runs body on a new UI thread in a new empty working folder, which it returns to body.</summary>
    Public Sub Run(body As Action(Of String))
        Dim folder = Path.Combine(Path.GetTempPath(), "ufiledownload-test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Environment.CurrentDirectory = folder
        Dim failure As Exception = Nothing
        Dim thread As New Thread(Sub()
                                     Try
                                         SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
                                         body(folder)
                                     Catch ex As Exception
                                         failure = ex
                                     End Try
                                 End Sub)
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        thread.Join()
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

    ''' <summary>Runs body while a timer reads the text of each message box that opens and closes it.</summary>
    Public Function AnswerMessageBoxes(body As Action) As List(Of String)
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
            body()
        End Using
        Return texts
    End Function
End Module
