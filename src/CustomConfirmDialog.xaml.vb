' Shows a modal confirmation window that mimics the standard MessageBox. The constructor fills in
' the title and message, using built-in text when either is blank, then relabels or hides the two
' buttons to suit the requested MessageBoxButton. Each click handler stores a MessageBoxResult and
' sets DialogResult, which closes the window. Show builds the dialog, blocks on ShowDialog and
' returns the stored Result.
Imports System.Windows

Public Class CustomConfirmDialog
    ''' <summary>
    ''' Stays None if the window closes without any of the three click handlers running.
    ''' </summary>
    Public Property Result As MessageBoxResult = MessageBoxResult.None
    Private ReadOnly buttonOption As MessageBoxButton

    Public Sub New(message As String, title As String, buttonOption As MessageBoxButton, Optional iconOption As MessageBoxImage = MessageBoxImage.None)
        InitializeComponent()
        Me.buttonOption = buttonOption
        TxtTitle.Text = If(String.IsNullOrWhiteSpace(title), "ຢືນຢັນການດຳເນີນການ", title)
        TxtMessage.Text = If(String.IsNullOrWhiteSpace(message), "ທ່ານຕ້ອງການດຳເນີນການຕໍ່ບໍ?", message)

        ConfigureButtons()
    End Sub

    Private Sub ConfigureButtons()
        Select Case buttonOption
            Case MessageBoxButton.OK
                BtnNo.Visibility = Visibility.Collapsed
                BtnYes.Content = "ຕົກລົງ"
            Case MessageBoxButton.OKCancel
                BtnNo.Content = "ຍົກເລີກ"
                BtnYes.Content = "ຕົກລົງ"
            Case MessageBoxButton.YesNoCancel, MessageBoxButton.YesNo
                BtnNo.Content = "ບໍ່"
                BtnYes.Content = "ແມ່ນ"
        End Select

        ' Puts initial focus on the negative button rather than the confirming one.
        BtnNo.Focus()
    End Sub

    Private Sub BtnYes_Click(sender As Object, e As RoutedEventArgs)
        Result = If(buttonOption = MessageBoxButton.OK OrElse buttonOption = MessageBoxButton.OKCancel, MessageBoxResult.OK, MessageBoxResult.Yes)
        DialogResult = True
    End Sub

    Private Sub BtnNo_Click(sender As Object, e As RoutedEventArgs)
        ' For OK and OKCancel this button means Cancel. For YesNo and YesNoCancel it means No.
        Result = If(buttonOption = MessageBoxButton.YesNo OrElse buttonOption = MessageBoxButton.YesNoCancel, MessageBoxResult.No, MessageBoxResult.Cancel)
        DialogResult = False
    End Sub

    Private Sub BtnClose_Click(sender As Object, e As RoutedEventArgs)
        Result = MessageBoxResult.Cancel
        DialogResult = False
    End Sub

    Public Shared Function Show(owner As Window, message As String, Optional title As String = "", Optional buttonOption As MessageBoxButton = MessageBoxButton.OK, Optional iconOption As MessageBoxImage = MessageBoxImage.None) As MessageBoxResult
        Dim win = New CustomConfirmDialog(message, title, buttonOption, iconOption)
        ' Set the owner if provided
        If owner IsNot Nothing Then
            win.Owner = owner
        End If
        win.ShowDialog()
        Return win.Result
    End Function
End Class
