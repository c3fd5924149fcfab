Imports QuickCodeLib
Imports Syncfusion.Windows.Forms.Edit

''' <summary>
''' Dialog that expands a typed source line into the selected language and copies the result to the
''' clipboard.
''' </summary>
Friend Class TestQuickCodeForm
    Inherits Form

    '
    'Constructor
    '
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    '
    'The QuickCode to expand
    '
    Friend Property QuickCode() As QuickCodeLib.QuickCode
        Get
            Return qcEdit.QuickCode
        End Get
        Set(ByVal Value As QuickCodeLib.QuickCode)
            qcEdit.QuickCode = Value

            ' Textbox always contains the patterns without the language markers
            Dim pat As String = Value.Pattern
            ' Only the marker characters are removed, and the text between them stays. For
            ' example, "a%{b}%c" becomes "abc". Value must not be Nothing.
            pat = pat.Replace("%%", "")
            pat = pat.Replace("%{", "")
            pat = pat.Replace("}%", "")
            ' When the text differs, this raises TextChanged, which runs Expand, so setting
            ' QuickCode also refreshes the expansion.
            TextBoxSource.Text = pat
        End Set
    End Property

    '
    'The Language to expand to
    '
    Friend Property Language() As QuickCodeLanguage
        Get
            Return qcEdit.Language
        End Get
        Set(ByVal value As QuickCodeLanguage)
            qcEdit.Language = value
        End Set
    End Property

    ' 
    'PRIVATE
    '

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
    'Text in textbox changed. Do expansion.
    '
    Private Sub TextBoxSource_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxSource.TextChanged
        Try
            Expand()

            TextBoxSource.Focus()
        Catch ex As Exception
            ' ExceptionHandler must be set before any text change, including one caused by setting
            ' QuickCode.
            ExceptionHandler.Handle("Could not expand current source text", ex)
        End Try
    End Sub

    '
    'Update buttons
    '
    Private Sub UpdateUI()
        If Not qcEdit.CurrentEditControl Is Nothing Then
            ' Lines are 1-based, as in the copy loop. An expansion whose first line is empty keeps
            ' Copy disabled.
            ButtonCopy.Enabled = qcEdit.CurrentEditControl.PhysicalLineCount > 0 AndAlso _
                        qcEdit.CurrentEditControl.GetLineText(1) <> ""
        Else
            ButtonCopy.Enabled = False
        End If
    End Sub

    '
    'Expand source
    '
    Private Sub Expand()
        ' Expansion must finish before UpdateUI so the button reflects the new text.
        qcEdit.Expand(TextBoxSource.Text)
        UpdateUI()
    End Sub

    '
    'Copy contents of codeEdit to clipboard
    '
    Private Sub ButtonCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCopy.Click
        Try
            ' Get the active code edit
            Dim codeEdit As EditControl = qcEdit.CurrentEditControl

            ' Get the content of the Syncfusion edit control
            Dim ExpandedCode As String = ""
            Dim i As Integer
            ' Every line, including the last, gets a trailing CRLF. For example, lines "a" and "b"
            ' give "a" CRLF "b" CRLF, and an empty editor gives "".
            For i = 1 To codeEdit.PhysicalLineCount
                ExpandedCode &= codeEdit.GetLineText(i) & vbCrLf
            Next

            ' Copy the content of the Syncfusion edit control to the clipboard
            Windows.Forms.Clipboard.SetDataObject(ExpandedCode)
        Catch ex As Exception
            ExceptionHandler.Handle("Could not copy expansion to clipboard", ex)
        End Try
    End Sub

    Private Sub qcEdit_SelectedLanguageChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles qcEdit.SelectedLanguageChanged
        ' Recomputes the Copy state against whichever edit control is current after the switch.
        UpdateUI()
    End Sub
End Class
