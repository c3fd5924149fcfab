''' <summary>
''' Dialog for editing one QuickCode: the QuickCode setter copies the object's pattern, description
''' and priority into the text boxes and hands the object to the qcEdit editor for its expansions.
''' Each text change calls UpdateUI, which enables OK only when all three boxes are filled and
''' enables Test only when the current editor control holds text. OK and Test both run IsValid
''' first. OK writes the fields back and closes with DialogResult.OK, while Test pushes the editor
''' content into the object and opens TestQuickCodeForm. The caller should assign ExceptionHandler,
''' since every catch block reports through it.
''' </summary>
Friend Class QuickCodeDetailsForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ' ===============================================================
    ' Private members
    Private m_QuickCode As QuickCodeLib.QuickCode
    ''' <summary>
    ''' Every catch block calls Handle on this, so it should be set before the form is shown.
    ''' </summary>
    Private m_exceptionHandler As ALROTRA.Util.ExceptionHandler

    Friend Property QuickCode() As QuickCodeLib.QuickCode
        Get
            Return (m_QuickCode)
        End Get
        Set(ByVal Value As QuickCodeLib.QuickCode)
            ' The field is set before the text boxes because each TextChanged handler calls
            ' UpdateUI, which does nothing while the field is Nothing. Passing Nothing throws when
            ' Pattern is read below, after qcEdit has already been given it.
            m_QuickCode = Value

            qcEdit.Locked = False
            qcEdit.QuickCode = Value
            qcEdit.Language = QuickCodeLib.QuickCodeConfig.Language

            TextBoxPattern.Text = m_QuickCode.Pattern
            DescriptionTextBox.Text = m_QuickCode.Description
            PriorityTextBox.Text = m_QuickCode.Priority.ToString

            UpdateUI()
        End Set
    End Property

    Friend Property ExceptionHandler() As ALROTRA.Util.ExceptionHandler
        Get
            Return (m_exceptionHandler)
        End Get
        Set(ByVal Value As ALROTRA.Util.ExceptionHandler)
            m_exceptionHandler = Value
        End Set
    End Property

    Private Function IsValid() As Boolean
        ' The checks run in order, so only the first missing item is reported, and focus moves to
        ' that box.
        If DescriptionTextBox.Text = "" Then
            DescriptionTextBox.Select()
            MsgBox("No description specified!", MsgBoxStyle.OKOnly Or MsgBoxStyle.Exclamation, "QuickCode")
            Return (False)
        End If
        If TextBoxPattern.Text = "" Then
            TextBoxPattern.Select()
            MsgBox("No pattern specified!", MsgBoxStyle.OKOnly Or MsgBoxStyle.Exclamation, "QuickCode")
            Return (False)
        End If
        ' Loop thru languages looking for at least one expansion.  If
        ' found, the pattern is considered valid.
        Dim containsExpansion As Boolean = False
        ' Expansions are read from m_QuickCode, not from the editor, so text typed in qcEdit
        ' counts only once it has been stored in the object.
        For ndx As Integer = 0 To QuickCodeLib.QuickCode.LanguageCount - 1
            Dim lang As String = QuickCodeLib.QuickCode.Language(ndx).Key
            If m_QuickCode.Expansion(lang) <> "" Then
                containsExpansion = True
                Exit For
            End If
        Next
        If Not containsExpansion Then
            MsgBox("You must supply at least an expansion for one language!", MsgBoxStyle.OKOnly Or MsgBoxStyle.Exclamation, "QuickCode")
            Return (False)
        End If
        Return (True)
    End Function

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OKButton.Click
        Try
            ' First check if the pattern is valid
            If Not IsValid() Then
                Exit Sub
            End If

            m_QuickCode.Description = DescriptionTextBox.Text
            m_QuickCode.Pattern = TextBoxPattern.Text
            ' The KeyPress filter allows only digits to be typed, but a value such as
            ' "99999999999" overflows Integer. The exception is then handled, DialogResult stays
            ' unset and the dialog stays open.
            m_QuickCode.Priority = Integer.Parse(PriorityTextBox.Text)
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            ExceptionHandler.Handle("Could not process OK button", ex)
        End Try
    End Sub

    Private Sub UpdateUI()
        If m_QuickCode Is Nothing Then
            Exit Sub
        End If
        ' An empty priority disables OK, which keeps Integer.Parse from receiving an empty string.
        OKButton.Enabled = (TextBoxPattern.Text <> "") And (DescriptionTextBox.Text <> "") And _
           (PriorityTextBox.Text <> "")
        TestButton.Enabled = (qcEdit.CurrentEditControl.Text <> "")
    End Sub

    Private Sub TextBoxPattern_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBoxPattern.TextChanged
        Try
            UpdateUI()
        Catch ex As Exception
            ExceptionHandler.Handle("Could not handle pattern change", ex)
        End Try
    End Sub

    Private Sub DescriptionTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DescriptionTextBox.TextChanged
        Try
            UpdateUI()
        Catch ex As Exception
            ExceptionHandler.Handle("Could not handle description change", ex)
        End Try
    End Sub

    Private Sub ArgumentsTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            UpdateUI()
        Catch ex As Exception
            ExceptionHandler.Handle("Could not handle argument change", ex)
        End Try
    End Sub

    Private Sub TestButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TestButton.Click
        ' Validation runs before UpdateQuickCode, so the expansion check sees the object as it was
        ' before the current editor's text is pushed.
        If Not IsValid() Then
            Exit Sub
        End If
        Try
            Cursor = Cursors.WaitCursor
            qcEdit.UpdateQuickCode(qcEdit.CurrentEditControl)
            Dim testForm As New TestQuickCodeForm
            ' The pattern is written into the object here, so it stays changed even if the dialog
            ' is later cancelled.
            m_QuickCode.Pattern = TextBoxPattern.Text
            testForm.ExceptionHandler = ExceptionHandler
            testForm.Language = qcEdit.Language
            testForm.QuickCode = m_QuickCode
            testForm.ShowDialog(Me)
        Catch ex As Exception
            ExceptionHandler.Handle("Could not show test form", ex)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub PriorityTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PriorityTextBox.TextChanged
        Try
            UpdateUI()
        Catch ex As Exception
            ExceptionHandler.Handle("Could not handle priority change", ex)
        End Try
    End Sub

    Private Sub PriorityTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles PriorityTextBox.KeyPress
        Try
            ' Control characters such as Backspace pass through. Any other non-digit, for example
            ' "-", is suppressed, so negative priorities cannot be typed.
            If Char.IsControl(e.KeyChar) = False AndAlso (e.KeyChar < "0"c Or e.KeyChar > "9"c) Then
                e.Handled = True
            End If
        Catch ex As Exception
            ExceptionHandler.Handle("Could not handle priority keypress", ex)
        End Try
    End Sub

    Private Sub qcEdit_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles qcEdit.Enter
        ' With no AcceptButton, pressing Enter inside the editor goes to the editor instead of
        ' clicking OK.
        Me.AcceptButton = Nothing
    End Sub

    Private Sub qcEdit_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles qcEdit.Leave
        ' Restores Enter as the shortcut for OK once focus leaves the editor.
        Me.AcceptButton = OKButton
    End Sub

End Class
