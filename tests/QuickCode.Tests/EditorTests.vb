''' <summary>
''' The add-in's windows, driven as a user would: a timer on the UI thread takes the next step as soon as its
''' window is open.
''' </summary>
Public Class EditorTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own config folder under the temp path, and the editor test reads the
    ''' saved list back from QuickCode\QuickCode.xml inside it.
    ''' </summary>
    Private ReadOnly m_folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
    ''' <summary>
    ''' The timer looks at the open windows every 100 ms, so a step runs at most about a tenth of a
    ''' second after its window appears.
    ''' </summary>
    Private WithEvents m_user As New Timer With {.Interval = 100}
    ''' <summary>
    ''' Each step is offered an open window and returns True only once it has acted on it; the steps
    ''' stay in order, and a step is removed only when it returns True.
    ''' </summary>
    Private m_steps As New List(Of Func(Of Form, Boolean))
    ''' <summary>
    ''' The 30-second limit is fixed when the test object is built, so it covers the whole test
    ''' rather than each step.
    ''' </summary>
    Private ReadOnly m_deadline As Date = Date.Now.AddSeconds(30)

    Public Sub New()
        Directory.CreateDirectory(m_folder)
        ' The add-in under test runs in this process, so it sees this variable; the editor test
        ' expects its list to be saved under the folder.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", m_folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_user.Dispose()
        ' Deleting recursively also removes what the editor test leaves behind, such as the moved
        ' .bak file.
        Directory.Delete(m_folder, True)
    End Sub

    Private Sub m_user_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_user.Tick
        ' Closing a window changes Application.OpenForms, so the loop walks a copy taken before
        ' any window is closed.
        For Each form As Form In New ArrayList(Application.OpenForms)
            ' A step that never comes closes the windows, so that the test fails instead of waiting.
            If Date.Now > m_deadline Then form.Close()
            ' Only the first pending step is tried, and Exit For ends the tick after it succeeds,
            ' so one tick never runs two steps even if both windows are already open.
            If m_steps.Count > 0 AndAlso m_steps(0)(form) Then
                m_steps.RemoveAt(0)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clicks from the message loop, not from within the timer, so the timer goes on while the
    ''' click's dialog is open.
    ''' </summary>
    Private Shared Sub Click(ByVal form As Form, ByVal name As String)
        form.BeginInvoke(New MethodInvoker(AddressOf Find(Of Button)(form, name).PerformClick))
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        ' Nested controls are searched too, and the first match is taken; an unknown name fails
        ' with IndexOutOfRangeException on the empty result.
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub EditorDeletesAfterAskingAndSavesOnOK()
        Dim host As New HostDTE()
        Dim addIn As Object = VSHost.Program.CreateAddIn(VSHost.Program.ADDIN_PROGID)
        VSHost.Program.Connect(host, addIn)
        Dim question As String = Nothing
        ' Step 1 selects only the fourth entry in the editor and deletes it; the assertions below
        ' expect four entries to remain, with no "Try catch" entry.
        m_steps.Add(Function(f)
                        If f.Name <> "EditForm" Then Return False
                        Dim grid As ListBox = Find(Of ListBox)(f, "qcGrid")
                        grid.ClearSelected()
                        grid.SelectedIndex = 3
                        Click(f, "DeleteButton")
                        Return True
                    End Function)
        ' Step 2 treats any modal window other than the editor as the delete question, records its
        ' caption for the assertion, and accepts it.
        m_steps.Add(Function(f)
                        If f.Name = "EditForm" OrElse Not f.Modal Then Return False
                        question = f.Text
                        f.DialogResult = DialogResult.OK
                        Return True
                    End Function)
        ' A save that fails on closing keeps the window open with the changes.
        Dim listFile As String = Path.Combine(m_folder, "QuickCode", "QuickCode.xml")
        ' Step 3 moves the list file aside and puts a directory in its place, so writing the file
        ' fails; closing is queued so this step can return first.
        m_steps.Add(Function(f)
                        If f.Name <> "EditForm" Then Return False
                        File.Move(listFile, listFile & ".bak")
                        Directory.CreateDirectory(listFile)
                        f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
                        Return True
                    End Function)
        ' Step 4 answers Yes to the question asked on closing.
        m_steps.Add(Function(f)
                        If f.Name = "EditForm" OrElse Not f.Modal Then Return False
                        f.DialogResult = DialogResult.Yes
                        Return True
                    End Function)
        ' Step 5 closes the error window shown for the failed save.
        m_steps.Add(Function(f)
                        If f.Name <> "ExceptionForm" Then Return False
                        f.Close()
                        Return True
                    End Function)
        ' Step 6 removes the directory so the save can succeed, then presses OK.
        m_steps.Add(Function(f)
                        If f.Name <> "EditForm" Then Return False
                        Directory.Delete(listFile)
                        Click(f, "OKButton")
                        Return True
                    End Function)
        ' The timer must be running before Exec, because every step runs while the editor is open
        ' inside that call.
        m_user.Start()
        VSHost.Program.Exec(addIn, VSHost.Program.ADDIN_PROGID & ".QuickCodeEditor")

        Assert.Equal("QuickCode Editor", question)
        Dim saved As New QuickCodeLib.QuickCodeList()
        saved.Filename = Path.Combine(m_folder, "QuickCode", "QuickCode.xml")
        saved.LoadList()
        Assert.Equal(4, saved.Count)
        Assert.False(saved.ContainsKey(QuickCodeLib.QuickCode.QCKey("Try catch", "try")))

        ' Shutdown is called in the host's order, first OnBeginShutdown, then OnDisconnection.
        CType(addIn, Extensibility.IDTExtensibility2).OnBeginShutdown(New Object() {})
        CType(addIn, Extensibility.IDTExtensibility2).OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, New Object() {})
    End Sub

    <Fact>
    Public Sub StartupCompleteLoadsAnAddInConnectedAtStartup()
        Dim host As New HostDTE()
        Dim addIn As Extensibility.IDTExtensibility2 = VSHost.Program.CreateAddIn(VSHost.Program.ADDIN_PROGID)
        ' When connected at startup, the add-in has not yet registered its command;
        ' OnStartupComplete registers it.
        addIn.OnConnection(host.AsDTE(), Extensibility.ext_ConnectMode.ext_cm_Startup, StandInProxy.Wrap(Of AddIn)(New HostAddIn(VSHost.Program.ADDIN_PROGID)), New Object() {})
        Assert.Null(host.Commands.Item("QuickCode2005.QuickCode.InsertQuickCode"))
        addIn.OnStartupComplete(New Object() {})
        Assert.NotNull(host.Commands.Item("QuickCode2005.QuickCode.InsertQuickCode"))
    End Sub

    <Fact>
    Public Sub ErrorReportShowsTheMessageAndTogglesTheDump()
        Dim message As String = Nothing
        Dim details As String = Nothing
        ' This step checks no window name, so it acts on the first open window, which is the error
        ' report.
        m_steps.Add(Function(f)
                        message = Find(Of TextBox)(f, "messageTextBox").Text
                        ' The details button opens no dialog, so it is clicked directly; details
                        ' stays Nothing if the box does not become visible, and then Contains
                        ' fails.
                        Find(Of Button)(f, "detailsButton").PerformClick()
                        Dim detailsBox As TextBox = Find(Of TextBox)(f, "detailsTextBox")
                        If detailsBox.Visible Then details = detailsBox.Text
                        f.Close()
                        Return True
                    End Function)
        m_user.Start()
        ' Handle shows the report on this thread, and the timer step closes it.
        Call New QuickCode.QCExceptionHandler().Handle("Could not save", New IOException("Disk full"))
        Assert.Equal("Could not save", message)
        Assert.Contains("Message: Disk full", details)
    End Sub

    <Fact>
    Public Sub OptionsRefuseABadDateFormat()
        ' The form is never shown; changing the combo's text alone updates the OK button and the
        ' example label.
        Using form As New QuickCode.OptionsForm()
            Dim format As ComboBox = Find(Of ComboBox)(form, "dateFormatComboBox")
            format.Text = "%"
            Assert.False(Find(Of Button)(form, "okButton").Enabled)
            format.Text = "yyyy"
            Assert.True(Find(Of Button)(form, "okButton").Enabled)
            Assert.Equal(Date.Today.Year.ToString(), Find(Of Label)(form, "exampleLabel").Text)
        End Using
    End Sub
End Class
