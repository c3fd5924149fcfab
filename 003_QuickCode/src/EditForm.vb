' Lets the user browse and maintain a QuickCode list shown in qcGrid: the list is loaded when the
' form loads, entries can be added, edited, deleted, imported, copied and pasted, and the list is
' written back only after a change. Each handler that changes the list follows the same order:
' change m_quickCodeList, call RefreshList to rebind the grid (optionally reselecting a key), call
' UpdateUI for button states, then set m_bMustSave. That flag is consumed by OK, which saves and
' closes, or by the Closing handler, which asks whether to save. Application.Idle also drives
' UpdateUI so the buttons follow the selection. Both QuickCodeList and ExceptionHandler must be
' assigned before the form loads, because Load uses the list and reports failures through the
' handler.
Imports ALROTRA.Util

Friend Class EditForm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set by every handler that changes the list; cleared only after a successful SaveList or when
    ''' the user answers No on closing.
    ''' </summary>
    Private m_bMustSave As Boolean
    Private m_quickCodeList As QuickCodeLib.QuickCodeList
    Private m_exceptionHandler As ALROTRA.Util.ExceptionHandler
    ''' <summary>
    ''' The form edits this object in place: Load calls LoadList on it, so the caller supplies the
    ''' list object and the form fills it.
    ''' </summary>
    Friend Property QuickCodeList() As QuickCodeLib.QuickCodeList
        Get
            Return m_quickCodeList
        End Get
        Set(ByVal Value As QuickCodeLib.QuickCodeList)
            m_quickCodeList = Value
        End Set
    End Property

    Friend Property ExceptionHandler() As ALROTRA.Util.ExceptionHandler
        Get
            Return m_exceptionHandler
        End Get
        Set(ByVal Value As ALROTRA.Util.ExceptionHandler)
            m_exceptionHandler = Value
        End Set
    End Property

    ''' <summary>
    ''' Rebinds the grid without selecting anything in particular.
    ''' </summary>
    Private Sub RefreshList()
        RefreshList("")
    End Sub

    ''' <summary>
    ''' Rebinds by reassigning the grid's QuickCodeList, then, for a nonempty key, clears the
    ''' selection and selects the row at the key's index in the list. A failure to deselect row 0 is
    ''' ignored, while a failure to select the key is reported with the key in the message.
    ''' </summary>
    Private Sub RefreshList(ByVal selectKey As String)
        qcGrid.QuickCodeList = m_quickCodeList
        If selectKey <> "" Then
            qcGrid.ClearSelected()
            If qcGrid.SelectedCount > 0 Then
                Try
                    qcGrid.SetSelected(0, False)
                Catch
                End Try
            End If
            Try
                qcGrid.SelectedIndex = m_quickCodeList.IndexOfKey(selectKey)
            Catch ex As Exception
                ExceptionHandler.Handle("Could not select QuickCode '" & selectKey & "'", ex)
            End Try
        End If
    End Sub

    Private Sub UpdateUI()
        ' Update button state
        EditButton.Enabled = qcGrid.SelectedCount = 1
        ButtonTest.Enabled = qcGrid.SelectedCount = 1
        CopyButton.Enabled = m_quickCodeList.Count > 0
        DeleteButton.Enabled = m_quickCodeList.Count > 0
    End Sub

    ''' <summary>
    ''' Runs whenever the message loop goes idle, so button states stay current even for changes the
    ''' grid does not signal.
    ''' </summary>
    Private Sub Application_Idle(ByVal sender As Object, ByVal e As System.EventArgs)
        UpdateUI()
    End Sub

    Private Sub EditForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Initialize
        Try
            AddHandler Application.Idle, AddressOf Application_Idle

            ' Load the list
            m_quickCodeList.LoadList()

            RefreshList()
            UpdateUI()

            ' Selecting row 0 makes Edit and Test available as soon as a nonempty list appears.
            If qcGrid.QuickCodeList.Count > 0 Then
                Me.Visible = True
                qcGrid.SetSelected(0, True)
            End If
        Catch ex As Exception
            m_exceptionHandler.Handle("Could not initialize QuickCode Edit Form", ex)
        End Try
        Dim helpFileName As String = ""
        Try
            Dim baseDir As String
            Dim uri As System.Uri = New Uri(System.Reflection.Assembly.GetExecutingAssembly().CodeBase)
            baseDir = uri.LocalPath
            baseDir = System.IO.Path.GetDirectoryName(baseDir)
            helpFileName = System.IO.Path.Combine(baseDir, HelpProvider.HelpNamespace)
            HelpProvider.HelpNamespace = helpFileName
        Catch ex As Exception
            m_exceptionHandler.Handle("Could not initialize help file name to '" & helpFileName & "'", ex)
        End Try
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        ' Save list
        Try
            ' A failing SaveList returns without closing and leaves m_bMustSave True, so a later
            ' close still asks about saving.
            If m_bMustSave Then
                m_quickCodeList.SaveList()
                m_bMustSave = False
            End If
        Catch ex As Exception
            m_exceptionHandler.Handle("Could not save QuickCode list", ex)
            Return
        End Try

        ' Close
        Me.DialogResult = DialogResult.OK
        ' m_bMustSave is False by now, so the Closing handler raised here does not prompt.
        Me.Close()
    End Sub

    Private Sub NewButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewButton.Click
        ' Create new QuickCode
        Try
            Dim quickCodeDetailsForm As New QuickCode.QuickCodeDetailsForm()
            quickCodeDetailsForm.ExceptionHandler = ExceptionHandler
            ' A new entry starts blank with priority 50 and is edited in the details dialog before
            ' it touches the list.
            quickCodeDetailsForm.QuickCode = New QuickCodeLib.QuickCode("", "", 50)
            If quickCodeDetailsForm.ShowDialog(Me) = DialogResult.OK Then
                ' Add it to the list
                Try
                    ' MergeItem returns the list entry to update. Only nonempty expansions are
                    ' copied onto it, so any expansion qc already holds for a language left blank
                    ' in the dialog is kept.
                    Dim qc As QuickCodeLib.QuickCode = m_quickCodeList.MergeItem(quickCodeDetailsForm.QuickCode)
                    Dim iLanguage As Integer
                    For iLanguage = 0 To QuickCodeLib.QuickCode.LanguageCount - 1
                        Dim language As QuickCodeLib.QuickCodeLanguage = QuickCodeLib.QuickCode.Language(iLanguage)
                        If quickCodeDetailsForm.QuickCode.Expansion(language.Key) <> "" Then
                            qc.Expansion(language.Key) = quickCodeDetailsForm.QuickCode.Expansion(language.Key)
                        End If
                    Next iLanguage

                    ' Reselects the added entry by its key so the user sees where it landed.
                    RefreshList(qc.Key)
                    UpdateUI()
                    m_bMustSave = True
                Catch
                    ' Failures while adding are shown in a message box rather than passed to
                    ' ExceptionHandler.
                    MsgBox("Could not add QuickCode to list!", MsgBoxStyle.Critical, "QuickCode Editor")
                End Try
            End If
        Catch ex As Exception
            m_exceptionHandler.Handle("Could not create new QuickCode", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Edits a copy built from description, pattern, priority and every language's expansion, so
    ''' Cancel leaves the listed entry untouched. On OK the old entry is removed by its own key
    ''' before the edited one is merged, so a changed key does not leave the old entry behind.
    ''' Unlike New, every expansion is copied back, including empty ones, so clearing an expansion
    ''' in the dialog clears it in the list.
    ''' </summary>
    Private Sub EditSelectedQuickCode()
        ' Edit selected quickcode
        If SelectedQuickCode() Is Nothing Then
            Return
        End If

        Try
            Dim quickCodeDetailsForm As New QuickCode.QuickCodeDetailsForm()
            quickCodeDetailsForm.ExceptionHandler = ExceptionHandler
            Dim qc As QuickCodeLib.QuickCode = SelectedQuickCode()
            Dim qcEdit As New _
                QuickCodeLib.QuickCode(qc.Description, qc.Pattern, qc.Priority)
            Dim iLanguage As Integer
            For iLanguage = 0 To QuickCodeLib.QuickCode.LanguageCount - 1
                Dim languageID As String = QuickCodeLib.QuickCode.Language(iLanguage).Key
                qcEdit.Expansion(languageID) = qc.Expansion(languageID)
            Next iLanguage

            quickCodeDetailsForm.QuickCode = qcEdit
            If quickCodeDetailsForm.ShowDialog(Me) = DialogResult.OK Then
                ' Remove the old QuickCode
                m_quickCodeList.Remove(qc.Key)

                ' Add it to the list
                qc = m_quickCodeList.MergeItem(quickCodeDetailsForm.QuickCode)
                For iLanguage = 0 To QuickCodeLib.QuickCode.LanguageCount - 1
                    Dim languageID As String = QuickCodeLib.QuickCode.Language(iLanguage).Key
                    qc.Expansion(languageID) = quickCodeDetailsForm.QuickCode.Expansion(languageID)
                Next iLanguage

                ' Reselects by the edited entry's key, which may differ from the one removed.
                RefreshList(quickCodeDetailsForm.QuickCode.Key)
                UpdateUI()
                m_bMustSave = True
            End If
        Catch ex As Exception
            m_exceptionHandler.Handle("Could not edit QuickCode", ex)
        End Try
    End Sub

    Private Sub EditButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditButton.Click
        EditSelectedQuickCode()
    End Sub

    Private Sub DeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButton.Click
        ' Delete selected quickcode(s)
        Dim nSelect As Integer
        Try
            ' With no counted selection, the grid's own SelectedQuickCode is used; with one, the
            ' first selected index is found by scanning. Both paths confirm using the entry's
            ' description.
            nSelect = qcGrid.SelectedCount
            If nSelect = 0 Or nSelect = 1 Then
                Dim qcSelect As QuickCodeLib.QuickCode = Nothing
                If nSelect = 0 Then
                    qcSelect = SelectedQuickCode()
                Else
                    Dim i As Integer
                    For i = 0 To m_quickCodeList.Count - 1
                        If qcGrid.GetSelected(i) Then
                            qcSelect = m_quickCodeList.Item(i)
                            Exit For
                        End If
                    Next i
                End If
                If Not IsNothing(qcSelect) Then
                    If MsgBox("Do you really want to delete QuickCode '" & qcSelect.Description & "'?", MsgBoxStyle.Question Or MsgBoxStyle.OkCancel, "QuickCode Editor") = MsgBoxResult.Ok Then
                        qcGrid.ClearSelected()
                        m_quickCodeList.Remove(qcSelect.Key)
                        RefreshList()
                        UpdateUI()
                        m_bMustSave = True
                    End If
                End If
            Else
                If MsgBox("Do you really want to delete these " & nSelect.ToString() & " QuickCodes?", MsgBoxStyle.Question Or MsgBoxStyle.OkCancel, "QuickCode Editor") = MsgBoxResult.Ok Then
                    ' Indices are copied into an ArrayList before ClearSelected so they survive
                    ' clearing the selection.
                    Dim selected As New System.Collections.ArrayList(qcGrid.SelectedIndices)
                    qcGrid.ClearSelected()
                    Dim i As Integer
                    ' Removing from the last stored index backwards keeps earlier indices valid:
                    ' with rows 1 and 3 selected, row 3 goes first and then row 1, whereas
                    ' removing row 1 first would shift the old row 3 to index 2 and delete the
                    ' wrong entry.
                    For i = selected.Count - 1 To 0 Step -1
                        m_quickCodeList.Remove(m_quickCodeList.Item(CInt(selected(i))).Key)
                    Next i
                    RefreshList()
                    UpdateUI()
                    m_bMustSave = True
                End If
            End If
        Catch ex As Exception
            m_exceptionHandler.Handle("Could not delete QuickCode", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs for OK, Cancel and the window's own close box alike, so unsaved changes are checked on
    ''' every way out.
    ''' </summary>
    Private Sub EditForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Ask to save if we must save
        Try
            If m_bMustSave Then
                ' Yes saves and closes, No discards and closes, and Cancel, or a save that
                ' fails, keeps the window open.
                Select Case MsgBox("You have made changes. Save these changes?", MsgBoxStyle.Question Or MsgBoxStyle.OkCancel Or MsgBoxStyle.YesNoCancel, "QuickCode Editor")
                    Case MsgBoxResult.Yes
                        m_quickCodeList.SaveList()
                        m_bMustSave = False
                    Case MsgBoxResult.No
                        m_bMustSave = False
                    Case MsgBoxResult.Cancel
                        e.Cancel = True
                End Select
            End If
        Catch ex As Exception
            m_exceptionHandler.Handle("Could not handle EditForm Closing event", ex)
            ' m_bMustSave keeps its value when an exception is raised, so the next close attempt
            ' prompts again.
            e.Cancel = True
        End Try
    End Sub

    Private Sub AboutButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutButton.Click
        ' Show about form
        Try
            Dim form As New QuickCode.QuickCodeAboutForm()
            form.ShowDialog(Me)
        Catch ex As Exception
            m_exceptionHandler.Handle("Could not display About dialog", ex)
        End Try
    End Sub

    Private Sub ImportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImportButton.Click
        ' Import QuickCodes from file
        Try
            If ImportFileDialog.ShowDialog(Me) = DialogResult.OK Then
                ' Entries from the chosen file are merged into the current list; the list is
                ' marked changed whatever the file contained.
                m_quickCodeList.MergeList(ImportFileDialog.FileName)
                RefreshList()
                UpdateUI()
                m_bMustSave = True
            End If
        Catch ex As Exception
            m_exceptionHandler.Handle("Could not import QuickCodes", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The test dialog uses the configured QuickCodeConfig.Language and the single selected entry;
    ''' the wait cursor is restored on every path, including exceptions.
    ''' </summary>
    Private Sub ButtonTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonTest.Click
        If SelectedQuickCode() Is Nothing Then
            Return
        End If
        Try
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Try
                Dim form As New TestQuickCodeForm()
                form.ExceptionHandler = ExceptionHandler
                form.Language = QuickCodeLib.QuickCodeConfig.Language
                form.QuickCode = SelectedQuickCode()
                form.ShowDialog(Me)
            Finally
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End Try
        Catch ex As Exception
            Me.Cursor = System.Windows.Forms.Cursors.Default
            m_exceptionHandler.Handle("Could not display Test form for selected QuickCode", ex)
        End Try
    End Sub

    Private Sub EditForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
        Catch ex As Exception
            m_exceptionHandler.Handle("Form resize failed", ex)
        End Try
    End Sub

    Private Sub CopyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyButton.Click
        ' Copy selected QuickCodes to clipboard
        Dim selectedList As QuickCodeLib.QuickCodeList

        Try
            ' The reported count is the number of selected rows merged into the temporary list,
            ' and can be 0 when nothing is selected.
            selectedList = SelectedQuickCodeList()
            selectedList.CopyToClipBoard()
            System.Windows.Forms.MessageBox.Show(selectedList.Count.ToString() & " QuickCode(s) copied to clipboard.", "QuickCode", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        Catch ex As Exception
            m_exceptionHandler.Handle("Could not copy selected QuickCode to clipboard", ex)
        End Try
    End Sub

    Private Sub PasteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteButton.Click
        Dim nPasted As Integer

        Try
            ' The list is marked changed even when nPasted is 0.
            nPasted = m_quickCodeList.PasteFromClipBoard()
            RefreshList()
            UpdateUI()
            m_bMustSave = True
            System.Windows.Forms.MessageBox.Show(nPasted.ToString() & " QuickCode(s) pasted from clipboard.", "QuickCode", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        Catch ex As Exception
            m_exceptionHandler.Handle("Could not paste QuickCodes from clipboard", ex)
        End Try
    End Sub

    Private Function SelectedQuickCode() As QuickCodeLib.QuickCode
        Return qcGrid.SelectedQuickCode()
    End Function

    ''' <summary>
    ''' Walks indices up to the list's Count and reads entries from qcGrid.Items, relying on
    ''' RefreshList having bound the grid rows in the same order as the list.
    ''' </summary>
    Private Function SelectedQuickCodeList() As QuickCodeLib.QuickCodeList
        Dim i As Integer
        Dim list As New QuickCodeLib.QuickCodeList

        For i = 0 To m_quickCodeList.Count - 1
            If qcGrid.GetSelected(i) Then
                list.MergeItem(CType(qcGrid.Items(i), QuickCodeLib.QuickCode))
            End If
        Next i
        Return list
    End Function

    Private Sub qcGrid_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles qcGrid.SelectedValueChanged
        ' UpdateUI reads m_quickCodeList.Count, so selection changes do nothing until a list has
        ' been assigned.
        If m_quickCodeList Is Nothing Then
            Return
        End If

        Try
            UpdateUI()
        Catch ex As Exception
            m_exceptionHandler.Handle("Could not handle selection change", ex)
        End Try
    End Sub

    Private Sub qcGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles qcGrid.DoubleClick
        ' A double-click that leaves no row selected is ignored.
        If qcGrid.SelectedIndex <> -1 Then
            EditSelectedQuickCode()
        End If
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        ' Leaves DialogResult unset; the Closing handler decides what happens to unsaved changes.
        Me.Close()
    End Sub

    Private Sub optionsButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles optionsButton.Click
        ' Edit options
        Try
            Dim form As New OptionsForm()
            form.ExceptionHandler = m_exceptionHandler
            form.ShowDialog(Me)
        Catch ex As Exception
            m_exceptionHandler.Handle("Error showing Options form", ex)
        End Try
    End Sub

    Private Sub HlpButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HlpButton.Click
        System.Windows.Forms.Help.ShowHelp(Me, HelpProvider.HelpNamespace, System.Windows.Forms.HelpNavigator.TableOfContents)
    End Sub

    Private Sub EditForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' F1 with no modifier opens help through the same path as the help button, showing the
        ' table of contents of the file resolved in Load.
        If e.KeyCode = Keys.F1 And Not e.Alt And Not e.Control And Not e.Shift Then
            HlpButton.PerformClick()
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Opens the forum page through the shell, passing the running assembly's version string as
        ' a query parameter.
        Process.Start("http://codeforum.example/?version=" & AssemblyUtil.GetAssemblyVersionString())
    End Sub


    Private Sub registerButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles registerButton.Click

        ' When already registered, the stored registration info is loaded to show the customer
        ' name, and No ends here. If loading that info throws, the error is reported and the
        ' registration form is still shown.
        If QuickCodeLib.QuickCodeConfig.IsRegistered() Then
            Dim reg As QuickCodeLib.RegInfo
            Try
                reg = New QuickCodeLib.RegInfo()
                reg.Load(QuickCodeLib.QuickCodeConfig.RegistrationInfo)
                If MsgBox("This copy of QuickCode 2005 is already registered to " & _
                  reg.Customer & "." & Environment.NewLine & _
                  Environment.NewLine & _
                  "Would you like to register with a different license code?", _
                    MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "Already registered") = MsgBoxResult.No Then
                    Return
                End If
            Catch ex As Exception
                m_exceptionHandler.Handle("Error validating registration", ex)
            End Try
        End If
        Try
            Dim form As New RegisterForm()
            form.ExceptionHandler = m_exceptionHandler
            form.ShowDialog(Me)
        Catch ex As Exception
            m_exceptionHandler.Handle("Error showing Registration form", ex)
        End Try
    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        ' Opens the support page through the shell.
        Process.Start("http://codeforum.example/support.aspx")
    End Sub
End Class
