' Reports an exception in a modal dialog captioned QuickCode, with the given title as message and
' a full exception dump as details, then disposes it.
Imports ALROTRA.Util


Public Class QCExceptionHandler
    Inherits ExceptionHandler
    Public Overrides Sub Handle(ByVal title As String, ByVal e As System.Exception)
        Dim exceptionForm As ExceptionForm = New ExceptionForm
        exceptionForm.Text = "QuickCode"
        exceptionForm.messageTextBox.Text = title
        exceptionForm.detailsTextBox.Text = ExceptionUtil.ExceptionDump(e)
        exceptionForm.ShowDialog()
        exceptionForm.Dispose()
    End Sub
End Class
