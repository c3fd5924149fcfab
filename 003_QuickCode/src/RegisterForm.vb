' Takes a license code from the text box and checks it by loading it into a RegInfo. Only a code
' that loads without error is stored in QuickCodeConfig and saved to the registry. An
' ApplicationException counts as an invalid code. Any other exception is passed to the handler
' supplied through ExceptionHandler. On load, the text box is filled with the stored code.
Imports QuickCodeLib

Public Class RegisterForm
    Inherits Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    '
    'The Exception Handler to use
    '
    Private m_exceptionHandler As ALROTRA.Util.ExceptionHandler
    Friend Property ExceptionHandler() As ALROTRA.Util.ExceptionHandler
        Get
            Return Me.m_exceptionHandler
        End Get
        Set(ByVal Value As ALROTRA.Util.ExceptionHandler)
            Me.m_exceptionHandler = Value
        End Set
    End Property

    '
    'OK clicked. Validate info in textbox
    '
    Private Sub okButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles okButton.Click
        Try
            Dim info As New RegInfo
            ' Validation runs before anything is stored, so if Load throws, the configuration and
            ' registry keep their previous value.
            info.Load(licenseCodeTextBox.Text)
            QuickCodeConfig.RegistrationInfo = licenseCodeTextBox.Text()
            QuickCodeConfig.SaveToRegistry()
            MsgBox("Thank you for registering QuickCode.NET 2005!", MsgBoxStyle.Exclamation, "Registration completed")
        Catch ex As ApplicationException
            MsgBox("The license code you entered is not valid." & _
                    Environment.NewLine & _
                    Environment.NewLine & _
                    "Please obtain a valid license at" & _
                    Environment.NewLine & _
                    Environment.NewLine & _
                    "http://licensing.example/register.aspx" & _
                    Environment.NewLine & _
                    Environment.NewLine & _
                    "and paste it into the text box." _
                    , MsgBoxStyle.Critical, "Registration failed")
            ' Resetting the form's DialogResult to None stops the dialog from closing, so the user
            ' can correct the code and try again.
            Me.DialogResult = DialogResult.None
        Catch ex As Exception
            m_exceptionHandler.Handle("Error validating the license code", ex)
            Me.DialogResult = DialogResult.None
        End Try
    End Sub

    '
    'Cancel clicked. Close the Form
    '
    Private Sub cancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cancelBtn.Click
        Me.Close()
    End Sub

    '
    'Link clicked. Open browser window
    '
    Private Sub LinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel.LinkClicked
        LinkLabel.Links(0).Visited = True
        ' The label's text is used as the address passed to Process.Start, so it must hold an
        ' openable URL.
        System.Diagnostics.Process.Start(LinkLabel.Text)
    End Sub

    '
    'Load registration info
    '
    Private Sub RegisterForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Pre-fills the box with the previously saved code, so reopening the form shows the
        ' current registration.
        licenseCodeTextBox.Text = QuickCodeConfig.RegistrationInfo
    End Sub
End Class
