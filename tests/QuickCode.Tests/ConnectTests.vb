''' <summary>
''' The add-in loaded by the stand-in host, with its own per-user folder.
''' </summary>
Public Class ConnectTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh folder for each test instance, used as the per-user settings folder and to hold the
    ''' document. Dispose deletes it with everything in it.
    ''' </summary>
    Private ReadOnly m_folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
    Private ReadOnly m_host As New HostDTE()
    Private m_addIn As Object
    ''' <summary>
    ''' A Windows Forms timer answers the add-in's dialogs. Exec does not return while one of them
    ''' is shown modally, and that dialog's message loop is what runs the Tick handler.
    ''' </summary>
    Private WithEvents m_answerer As New Timer With {.Interval = 100}
    Private m_choice As Integer

    Public Sub New()
        Directory.CreateDirectory(m_folder)
        ' The load test expects the add-in to create QuickCode\QuickCode.xml under this folder.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", m_folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_answerer.Dispose()
        Directory.Delete(m_folder, True)
    End Sub

    ''' <summary>
    ''' Opens a C# file holding the line, loads the add-in and runs Insert QuickCode on that line.
    ''' The chooser gets the QuickCode at m_choice; the question to register is answered No.
    ''' </summary>
    Private Function Insert(ByVal line As String) As HostDocument
        Dim fileName As String = Path.Combine(m_folder, "A.cs")
        File.WriteAllText(fileName, "class A" & vbLf & line & vbLf & "}")
        m_host.Open(fileName)
        m_addIn = VSHost.Program.CreateAddIn(VSHost.Program.ADDIN_PROGID)
        VSHost.Program.Connect(m_host, m_addIn)
        m_host.Document.HostSelection.GotoLine(2, False)
        m_answerer.Start()
        VSHost.Program.Exec(m_addIn, VSHost.Program.ADDIN_PROGID & ".InsertQuickCode")
        Return m_host.Document
    End Function

    Private Sub m_answerer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_answerer.Tick
        ' OpenForms is copied first because answering a modal form closes it, which changes the
        ' collection during the loop.
        For Each form As Form In New ArrayList(Application.OpenForms)
            If form.Name = "QuickCodePopupForm" Then
                ' m_choice picks the row of the chooser's list; it is 0 unless a test sets it.
                CType(form.Controls.Find("qcGrid", True)(0), ListBox).SelectedIndex = m_choice
                CType(form.Controls.Find("InsertButton", True)(0), Button).PerformClick()
            ElseIf form.Modal Then
                form.DialogResult = DialogResult.No
            End If
        Next
    End Sub

    <Fact>
    Public Sub LoadAddsCommandsMenuItemsAndBindingOnceAndCopiesTheDefaultList()
        For i As Integer = 1 To 2
            VSHost.Program.Connect(m_host, VSHost.Program.CreateAddIn(VSHost.Program.ADDIN_PROGID))
        Next
        Dim captions As New List(Of String)
        For Each control As HostCommandBarControl In m_host.CommandBars.Bar("Tools").Controls.Items
            captions.Add(control.Caption)
        Next
        Assert.Equal(New String() {"Insert QuickCode", "QuickCode Editor"}, captions.ToArray())
        Dim insertCommand As HostCommand = m_host.Commands.Item("QuickCode2005.QuickCode.InsertQuickCode")
        Assert.Equal(New Object() {"Text Editor::alt+q"}, insertCommand.Bindings)
        Assert.NotNull(m_host.Commands.Item("QuickCode2005.QuickCode.QuickCodeEditor"))
        Assert.True(File.Exists(Path.Combine(m_folder, "QuickCode", "QuickCode.xml")))

        Dim status As vsCommandStatus
        ' A third instance, never connected, still reports the editor command as supported and
        ' enabled.
        CType(VSHost.Program.CreateAddIn(VSHost.Program.ADDIN_PROGID), IDTCommandTarget).QueryStatus("QuickCode2005.QuickCode.QuickCodeEditor", vsCommandStatusTextWanted.vsCommandStatusTextWantedNone, status, Nothing)
        Assert.Equal(vsCommandStatus.vsCommandStatusSupported Or vsCommandStatus.vsCommandStatusEnabled, status)
    End Sub

    <Fact>
    Public Sub InsertReplacesTheLineIndentedWithTheCaretAtTheMark()
        Dim document As HostDocument = Insert("  for i n")
        Assert.Equal(New String() {"class A", "  for (int i = 0; i < n; i++)", "  {", "      ", "  }", "}"}, document.Lines.ToArray())
        Dim caret As HostPoint = document.HostSelection.ActivePoint
        Assert.Equal(4, caret.Line)
        Assert.Equal(7, caret.LineCharOffset)
    End Sub

    <Fact>
    Public Sub InsertLeavesALineThatMatchesNothing()
        Assert.Equal(New String() {"class A", "  fo i", "}"}, Insert("  fo i").Lines.ToArray())
    End Sub

    <Fact>
    Public Sub TheChooserInsertsTheChosenQuickCode()
        m_choice = 1
        Dim document As HostDocument = Insert("try")
        Assert.Equal("finally", document.Lines(5))
    End Sub
End Class
