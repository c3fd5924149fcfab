' Connects a line-expansion tool to the Visual Studio automation model. The host first calls
' OnConnection, which stores the DTE and AddIn objects every later step needs; InitializeAddIn
' then runs, either from there (when loaded after startup) or from OnStartupComplete.
' Initialization points the shared QuickCodeList at a per-user XML file, seeding it from a default
' file if needed, and registers two named commands on the Tools bar, with Alt+Q bound to the
' insert command. Exec dispatches those commands: the editor command shows a modal EditForm over
' the same list, and the insert command reads the current line, keeps the highest-priority
' matching QuickCodes, expands the chosen one and writes it back into the document.
Option Explicit On

Imports System.Runtime.InteropServices
Imports EnvDTE
Imports System.IO
Imports System.Reflection
Imports Microsoft.VisualStudio.CommandBars

''' <summary>
''' The ProgId supplies the "QuickCode2005.QuickCode." prefix that the host puts before each named
''' command, which is why AddCommand, Exec and QueryStatus compare full names carrying that prefix.
''' </summary>
<GuidAttribute("D7085B3F-77E6-4d80-96FF-65CFA93F42DC"), ProgId("QuickCode2005.QuickCode")> _
Public Class Connect
    Implements Extensibility.IDTExtensibility2
    Implements IDTCommandTarget

    ''' <summary>
    ''' One list instance is shared with the editor dialog and reloaded from its file before each
    ''' insertion. After InitializeAddIn, its Filename always points at the per-user settings file.
    ''' </summary>
    Private m_quickCodeList As New QuickCodeLib.QuickCodeList()
    Private applicationObject As DTE
    Private addInInstance As AddIn
    ''' <summary>
    ''' Holds a form only while the editor dialog is open. Exec uses it to reactivate the open
    ''' dialog instead of creating a second one, and OnBeginShutdown uses it to cancel the dialog.
    ''' </summary>
    Private WithEvents editForm As EditForm
    Private WithEvents TextEvents As TextEditorEvents
    Private m_connectMode As Extensibility.ext_ConnectMode
    Private exceptionHandler As ALROTRA.Util.ExceptionHandler = New QCExceptionHandler()

    ''' <summary>
    ''' Serves as the exclusive upper bound for Random.Next after each successful insertion, so the
    ''' registration prompt is considered about once in three insertions.
    ''' </summary>
    Public Const NAG_SCREEN_INTERVAL As Integer = 3
    Private numInsertions As Integer

    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate

    End Sub

    ''' <summary>
    ''' Clicking the dialog's own Cancel button sends any open editor session through its cancel
    ''' path. The Finally block still closes the form if that click throws.
    ''' </summary>
    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
        If Not IsNothing(editForm) Then
            Try
                editForm.CancelButton.PerformClick()
            Catch ex As Exception
                exceptionHandler.Handle("Error during shutdown", ex)
            Finally
                editForm.Close()
            End Try
        End If
    End Sub

    Private Sub InitializeAddIn()
        Const LIST_FILE_NAME As String = "QuickCode.xml"

        Dim appDataDir As String = Path.Combine( _
            Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), _
            "QuickCode")

        Dim filenameOfSettings As String = Path.Combine(appDataDir, LIST_FILE_NAME)
        Dim settingsFile As New FileInfo(filenameOfSettings)

        ' An existing user file is only pointed at here; it is not loaded, because InsertQuickCode
        ' calls LoadList before each use.
        If settingsFile.Exists() Then
            m_quickCodeList.Filename = filenameOfSettings
        Else
            Dim dirAppData As New DirectoryInfo(appDataDir)
            Dim directoryCreated As Boolean = True
            ' A folder that cannot be created does not stop startup. The flag only prevents the
            ' seeded list from being saved into a folder that is missing.
            Try
                dirAppData.Create()
            Catch ex As Exception
                directoryCreated = False
                MsgBox("Could not create QuickCode folder in '" & appDataDir & "': " & ex.Message, MsgBoxStyle.Critical, "QuickCode")
            End Try

            Dim addinDir As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location)
            Dim filenameOfDefaultSettings As String = Path.Combine(addinDir, "QuickCodeDefault.xml")
            Dim defaultSettingsFile As New FileInfo(filenameOfDefaultSettings)

            ' Seeding loads the default file that sits beside the add-in assembly, retargets the
            ' list to the user path and saves a copy there, so the next start takes the first
            ' branch. Load and save errors are ignored, and the list may then stay empty.
            If defaultSettingsFile.Exists() Then
                m_quickCodeList.Filename = filenameOfDefaultSettings
                Try
                    m_quickCodeList.LoadList()
                    m_quickCodeList.Filename = filenameOfSettings
                    If directoryCreated Then
                        m_quickCodeList.SaveList()
                    End If
                Catch
                End Try
            End If
            ' Repeated so the list ends up pointing at the user path even when there is no default
            ' file or loading it failed.
            m_quickCodeList.Filename = filenameOfSettings
        End If

        QuickCodeLib.QuickCodeConfig.LoadFromRegistry()

        With addInInstance
            Dim insertCommand As Command = Nothing
            Dim failed As Boolean = False

            Try
                AddCommand(addInInstance, "Tools", "QuickCodeEditor", "QuickCode Editor", "Edit the available list of QuickCodes", 102, vsCommandStyle.vsCommandStylePictAndText)
            Catch ex As Exception
                ' Only the inner exception is passed along, because AddCommand wraps command-bar
                ' failures in an ApplicationException that carries the original error as
                ' InnerException.
                exceptionHandler.Handle("Failed to add QuickCode Editor-command: " & ex.Message, ex.InnerException)
            End Try

            Try
                insertCommand = AddCommand(addInInstance, "Tools", "InsertQuickCode", "Insert QuickCode", "Insert QuickCode into current editor window", 104, vsCommandStyle.vsCommandStylePictAndText)
            Catch ex As Exception
                exceptionHandler.Handle("Failed to add Insert QuickCode-command: " & ex.Message, ex.InnerException)
                ' Marks the failure so the key binding step is skipped, since insertCommand would
                ' still be Nothing.
                failed = True
            End Try

            If Not failed Then
                Try
                    ' The string uses the host's "scope::keys" form. AddKeybindingToCommand only
                    ' sets it when the command has no bindings yet, so a binding the user changed
                    ' is kept.
                    AddKeybindingToCommand(insertCommand, "Text Editor::alt+q")
                Catch ex As Exception
                    MessageBox.Show("The shortcut Alt+Q could not be added to the current keyboard mapping scheme." & _
                        Environment.NewLine & Environment.NewLine & _
                        "Please save this scheme under a different name using 'Tools/Options/Environment/Keyboard/Save As...' to allow the keyboard shortcut to be added the next time you load QuickCode.", _
                        "QuickCode", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try
            End If

            ' Passing Nothing subscribes to editor events for all documents. Storing the result in
            ' the WithEvents field keeps the subscription alive.
            TextEvents = applicationObject.Events.TextEditorEvents(Nothing)
        End With
    End Sub

    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
        Try
            InitializeAddIn()
        Catch ex As Exception
            exceptionHandler.Handle("Error in QuickCode OnStartupComplete", ex)
        End Try
    End Sub

    Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
        Try
            applicationObject = CType(application, DTE)
            addInInstance = CType(addInInst, AddIn)
            m_connectMode = connectMode

            ' In every other connect mode, initialization is left to OnStartupComplete.
            If m_connectMode = Extensibility.ext_ConnectMode.ext_cm_AfterStartup Then
                InitializeAddIn()
            End If
        Catch ex As Exception
            exceptionHandler.Handle("Error in QuickCode OnConnection", ex)
        End Try
    End Sub

    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
    End Sub

    ''' <summary>
    ''' Creates the named command, or finds it if it already exists, then puts it at the top of the
    ''' given command bar unless a control with the same caption is already there. Throws when no
    ''' command can be obtained or the bar cannot be changed.
    ''' </summary>
    Private Function AddCommand(ByVal objAddIn As AddIn, ByVal commandBarName As String, ByVal commandName As String, ByVal commandCaption As String, ByVal tooltipText As String, ByVal bitmapNumber As Integer, ByVal flags As Integer) As Command
        Dim item As Command = Nothing
        Try
            item = applicationObject.Commands.AddNamedCommand(objAddIn, commandName, commandCaption, tooltipText, False, bitmapNumber, Nothing, flags)
        Catch ex As Exception
            ' When AddNamedCommand throws (for example, because the command survives from an
            ' earlier load), the command is found by scanning for its full prefixed name.
            For Each i As Command In applicationObject.Commands
                If i.Name = ("QuickCode2005.QuickCode." & commandName) Then
                    item = i
                    Exit For
                End If
            Next
        End Try
        If IsNothing(item) Then
            Throw New ApplicationException("Failed to add or locate command '" & commandName & "'")
        End If
        Try
            Dim targetBar As CommandBar = CType(applicationObject.CommandBars(commandBarName), CommandBar)
            Dim itemCanBeAdded As Boolean = True
            For Each i As CommandBarControl In targetBar.Controls
                ' Removing "&" accelerator markers lets "&QuickCode Editor" match "QuickCode
                ' Editor", which stops a duplicate menu entry from being added on each load.
                If i.Caption.Replace("&", "") = commandCaption Then
                    itemCanBeAdded = False
                    Exit For
                End If
            Next
            If itemCanBeAdded Then
                item.AddControl(targetBar, 1)
            End If
        Catch ex As Exception
            Throw New ApplicationException("Cannot add QuickCode menu item '" & commandName & "' to command bar '" & commandBarName, ex)
        End Try
        Return item
    End Function

    Private Sub AddKeybindingToCommand(ByVal commandObj As Command, ByVal keyBinding As String)
        'As at VS.NET 2002, getting keyboard bindings for VB.NET source code written by a 
        'VB.VET or C# add-in will not work because the menu commands are only enabled if 
        'the active window is a "code window", which is determined at the window level and 
        'not in the Language Service.  This scenario will be fixed with VS.NET "Whidbey".
        If keyBinding <> "" Then
            Dim bindings As Object() = CType(commandObj.Bindings, Object())
            ' Binding is added only when the command has none, so a user's own mapping is never
            ' overwritten.
            If bindings.Length = 0 Then
                bindings = New Object(0) {}
                bindings(0) = keyBinding
                commandObj.Bindings = bindings
            End If
        End If
    End Sub

    Public Sub Exec(ByVal cmdName As String, ByVal executeOption As EnvDTE.vsCommandExecOption, ByRef varIn As Object, ByRef varOut As Object, ByRef handled As Boolean) Implements IDTCommandTarget.Exec
        Try
            handled = False
            ' Only default execution is handled. Any other option, or an unknown name, leaves
            ' handled False so the host can go on routing the command.
            If (executeOption = vsCommandExecOption.vsCommandExecOptionDoDefault) Then
                If (cmdName = "QuickCode2005.QuickCode.InsertQuickCode") Then
                    InsertQuickCode(0)
                    handled = True
                    Exit Sub
                ElseIf (cmdName = "QuickCode2005.QuickCode.QuickCodeEditor") Then
                    If editForm Is Nothing Then
                        Dim newEditForm As New EditForm()
                        newEditForm.QuickCodeList = m_quickCodeList
                        newEditForm.ExceptionHandler = exceptionHandler

                        ' The field is set only for the duration of the blocking ShowDialog and
                        ' cleared afterwards, so each invocation gets a fresh form. The Activate
                        ' branch is reached only by a call made while the dialog is still showing.
                        editForm = newEditForm
                        newEditForm.ShowDialog()
                        editForm = Nothing
                        newEditForm.Dispose()
                    Else
                        editForm.Activate()
                    End If
                    handled = True
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            exceptionHandler.Handle("Error executing QuickCode command: " & cmdName, ex)
        End Try
    End Sub

    Public Sub QueryStatus(ByVal cmdName As String, ByVal neededText As EnvDTE.vsCommandStatusTextWanted, ByRef statusOption As vsCommandStatus, ByRef commandText As Object) Implements IDTCommandTarget.QueryStatus
        ' Both commands are reported as enabled whatever window is active. InsertQuickCode itself
        ' beeps when there is no usable document.
        If neededText = vsCommandStatusTextWanted.vsCommandStatusTextWantedNone Then
            If (cmdName = "QuickCode2005.QuickCode.InsertQuickCode") Then
                statusOption = CType(vsCommandStatus.vsCommandStatusSupported + vsCommandStatus.vsCommandStatusEnabled, vsCommandStatus)
            ElseIf (cmdName = "QuickCode2005.QuickCode.QuickCodeEditor") Then
                statusOption = CType(vsCommandStatus.vsCommandStatusSupported + vsCommandStatus.vsCommandStatusEnabled, vsCommandStatus)
            Else
                statusOption = vsCommandStatus.vsCommandStatusUnsupported
            End If
        End If
    End Sub

    ''' <summary>
    ''' A Line of 0 marks an interactive call, which takes the line number from the selection and
    ''' beeps on each failure. Any other value is used as given when placing the caret afterwards,
    ''' and beeps are suppressed.
    ''' </summary>
    Private Sub InsertQuickCode(ByVal Line As Integer)
        Dim interactive As Boolean = (Line = 0)

        If IsNothing(applicationObject.ActiveWindow) Then
            If interactive Then Beep()
            Exit Sub
        ElseIf applicationObject.ActiveWindow.Type <> vsWindowType.vsWindowTypeDocument Then
            If interactive Then Beep()
            Exit Sub
        ElseIf IsNothing(applicationObject) Then
            If interactive Then Beep()
            Exit Sub
        ElseIf IsNothing(applicationObject.ActiveDocument) Then
            If interactive Then Beep()
            Exit Sub
        End If

        ' The language is resolved first from the IDE's language name, then from the lower-cased
        ' file extension, so "Form1.VB" is looked up as ".vb".
        Dim lang As QuickCodeLib.QuickCodeLanguage = QuickCodeLib.QuickCode.GetLanguageByVSIDEName(applicationObject.ActiveDocument.Language)

        If IsNothing(lang) Then
            'Try to figure out language from file's extension
            Dim extension As String = System.IO.Path.GetExtension(applicationObject.ActiveDocument.Name).ToLower()

            lang = QuickCodeLib.QuickCode.GetLanguageByExtension(extension)
        End If

        ' Reloading here picks up changes saved by the editor dialog or made to the file.
        m_quickCodeList.LoadList()

        Dim selection As TextSelection = CType(applicationObject.ActiveDocument.Selection, TextSelection)
        Dim selectionStart As EditPoint = selection.ActivePoint.CreateEditPoint
        Dim source As String

        If interactive Then
            Dim anchorLine As Integer = selection.AnchorPoint.Line
            Dim bottomLine As Integer = selection.BottomPoint.Line

            ' A selection spanning more than one line is refused with a beep.
            If anchorLine = bottomLine Then
                Line = anchorLine
            Else
                Beep()
                Exit Sub
            End If
        End If

        selectionStart.StartOfLine()
        ' Reads the whole line and splits it. For "    prop x", indentationPart is "    " and
        ' source is "prop x", which is what the QuickCodes are matched against.
        Dim sourceWithIndentation As String = selectionStart.GetText(selectionStart.LineLength)
        Dim indentationPart As String = sourceWithIndentation.Substring(0, sourceWithIndentation.Length - sourceWithIndentation.TrimStart().Length)
        source = sourceWithIndentation.TrimStart()

        Dim matchingQuickCodes As New QuickCodeLib.QuickCodeList()

        ' A QuickCode counts only if it matches and has a non-empty expansion for the language.
        ' The first pass merges items at or above the running maximum, so items seen before a
        ' higher priority can slip in. For priorities 1, 3, 2, 3 it keeps {1, 3, 3}; the loop
        ' below then removes the 1.
        Dim highestMatchingPriority As Integer = -1
        For Each qc As QuickCodeLib.QuickCode In m_quickCodeList.QuickCodes()
            If qc.Matches(source) AndAlso qc.Expansion(lang.Key) <> "" Then
                If qc.Priority > highestMatchingPriority Then
                    highestMatchingPriority = qc.Priority
                End If

                If qc.Priority >= highestMatchingPriority Then
                    matchingQuickCodes.MergeItem(qc)
                End If
            End If
        Next qc

        Dim removedOne As Boolean
        Do
            removedOne = False

            ' Enumeration restarts after every Remove, because changing the collection while it is
            ' being enumerated would invalidate the For Each. The loop ends on the first pass that
            ' removes nothing.
            For Each qc As QuickCodeLib.QuickCode In matchingQuickCodes.QuickCodes()
                If qc.Priority < highestMatchingPriority Then
                    matchingQuickCodes.Remove(qc.Key)
                    removedOne = True
                    Exit For
                End If
            Next

            If Not removedOne Then
                Exit Do
            End If
        Loop

        Dim chosenQuickCode As QuickCodeLib.QuickCode
        ' No match gives nothing to insert, and exactly one match is used directly. Several
        ' matches go to a popup, where anything but OK also means nothing is inserted.
        If matchingQuickCodes.Count = 0 Then
            chosenQuickCode = Nothing
        ElseIf matchingQuickCodes.Count = 1 Then
            chosenQuickCode = CType(matchingQuickCodes.GetByIndex(0), QuickCodeLib.QuickCode)
        Else
            Dim qcpf As New QuickCodePopupForm
            qcpf.ExceptionHandler = exceptionHandler
            qcpf.Source = source
            qcpf.Language = lang
            qcpf.QuickCodeList = matchingQuickCodes
            If qcpf.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                chosenQuickCode = qcpf.QuickCode
            Else
                chosenQuickCode = Nothing
            End If
            qcpf.Dispose()
        End If

        Dim inserted As Boolean = False
        'try fancy code
        If chosenQuickCode IsNot Nothing Then
            Dim selectedQuickCodeResult As QuickCodeLib.QuickCodeResult = _
                chosenQuickCode.Expand(source, lang)

            ' Expand may return Nothing. That counts as no insertion, and an interactive call then
            ' beeps.
            If Not selectedQuickCodeResult Is Nothing Then
                Dim indentUnit As String
                Dim vsIDELanguage As String = applicationObject.ActiveDocument.Language
                ' Documents with no language name read their editor settings from the "PlainText"
                ' page.
                If vsIDELanguage = "" Then
                    vsIDELanguage = "PlainText"
                End If
                ' The indent unit is either a tab or IndentSize spaces (an IndentSize of 4 gives
                ' four spaces). ToString receives it together with the line's original
                ' indentation.
                If CType(applicationObject.Properties("TextEditor", vsIDELanguage).Item("InsertTabs").Value, Boolean) Then
                    indentUnit = vbTab
                Else
                    indentUnit = New String(" "c, Integer.Parse(applicationObject.Properties("TextEditor", vsIDELanguage).Item("IndentSize").Value.ToString()))
                End If

                If interactive Then
                    ' Selects from column 1 to the end of the line, so Insert replaces the whole
                    ' typed line, indentation included, with the expansion.
                    selection.StartOfLine(vsStartOfLineOptions.vsStartOfLineOptionsFirstColumn, False)
                    selection.EndOfLine(True)
                    selection.Insert(selectedQuickCodeResult.ToString(indentUnit, indentationPart), vsInsertFlags.vsInsertFlagsInsertAtEnd)
                Else
                    'switch off auto-indenting temporarily because it starts doing its 
                    'forensic "benefiting the user" stuff (+++) as soon as we insert a 
                    'carriage return which prevents us, basically FORCING us into creating
                    'crappy IDE code that sucks cos it crams parameters all the way over
                    'to the right and who wants that? fuck you microsoft!
                    Dim oldAutoIndentSetting As Integer = Integer.Parse(applicationObject.Properties("TextEditor", vsIDELanguage).Item("IndentStyle").Value.ToString())
                    applicationObject.Properties("TextEditor", vsIDELanguage).Item("IndentStyle").Value = vsIndentStyle.vsIndentStyleNone

                    ' Removes the selected text, or one character when nothing is selected, before
                    ' the expansion is inserted at the active point.
                    selection.Delete(1)
                    Dim cp As EditPoint = selection.ActivePoint.CreateEditPoint
                    cp.Insert(selectedQuickCodeResult.ToString(indentUnit, indentationPart))

                    'revert to former auto-indenting glory
                    applicationObject.Properties("TextEditor", vsIDELanguage).Item("IndentStyle").Value = oldAutoIndentSetting
                End If

                If selectedQuickCodeResult.HasCursorPosition Then
                    selection.MoveToLineAndOffset(Line + selectedQuickCodeResult.CursorLineOffset, indentationPart.Length + selectedQuickCodeResult.CursorColumnOffset + 1, False)
                Else
                    ' Without a marked cursor position, the caret goes back to the start line of
                    ' the expansion.
                    selection.GotoLine(Line, False)
                End If

                inserted = True
            End If
        End If

        If Not inserted Then
            If interactive Then
                Beep()
            End If
        End If

        If inserted Then
            numInsertions += 1

            ' Next(3) returns 0, 1 or 2, so the check passes on roughly one insertion in three.
            ' The prompt appears only when the configuration reports the copy as unregistered, and
            ' answering Yes opens the registration form.
            If New Random().Next(NAG_SCREEN_INTERVAL) = 0 Then
                If Not QuickCodeLib.QuickCodeConfig.IsRegistered Then
                    If MessageBox.Show("This is an unregistered copy of QuickCode 2005! Would you like to register it now?", "QuickCode 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                        ShowRegisterDialog()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the registration form modally. Any error goes to the exception handler instead of
    ''' propagating back into InsertQuickCode.
    ''' </summary>
    Private Sub ShowRegisterDialog()
        Try
            Dim rf As New RegisterForm
            rf.ExceptionHandler = exceptionHandler
            rf.ShowDialog()
        Catch ex As Exception
            exceptionHandler.Handle("Error showing Registration form", ex)
        End Try
    End Sub
End Class
