' The start of the stand-in for Visual Studio: it loads the add-in as the IDE does after start-up
' and runs its commands, as a user would from the Tools menu or with the key bound to them.
'   VSHost <file> <line>   Insert QuickCode on that line of the file, which is then saved
'   VSHost                 open the QuickCode Editor
Imports Extensibility

Public Module Program
    Public Const ADDIN_PROGID As String = "QuickCode2005.QuickCode"

    <STAThread()>
    Public Function Main(ByVal args As String()) As Integer
        ' As the IDE does, an error left unhandled in one of the add-in's windows is reported and
        ' the host goes on: here, a link that no browser can open.
        AddHandler System.Windows.Forms.Application.ThreadException, Sub(sender, e) Console.Error.WriteLine(e.Exception.Message)
        Dim host As New HostDTE()
        If args.Length >= 2 Then host.Open(args(0))

        Dim addInObject As Object = CreateAddIn(ADDIN_PROGID)
        Dim custom As Array = New Object() {}
        Connect(host, addInObject)

        Console.WriteLine("Tools menu:")
        For Each control As HostCommandBarControl In host.CommandBars.Bar("Tools").Controls.Items
            Console.WriteLine("  " & control.Caption)
        Next
        Dim insertCommand As HostCommand = host.Commands.Item(ADDIN_PROGID & ".InsertQuickCode")
        If insertCommand IsNot Nothing Then
            Console.WriteLine("Insert QuickCode key: " & String.Join(", ", CType(insertCommand.Bindings, Object())))
        End If

        If host.Document IsNot Nothing Then
            Dim line As Integer = Integer.Parse(args(1))
            host.Document.HostSelection.GotoLine(line, False)
            host.Document.HostSelection.EndOfLine(False)
            Console.WriteLine("Line " & line & ": " & host.Document.Lines(line - 1))
            Exec(addInObject, ADDIN_PROGID & ".InsertQuickCode")
            host.Document.Save()
            Dim caret As HostPoint = host.Document.HostSelection.ActivePoint
            Console.WriteLine("Caret: line " & caret.Line & ", column " & caret.LineCharOffset)
            Console.WriteLine(IO.File.ReadAllText(args(0)))
        Else
            Exec(addInObject, ADDIN_PROGID & ".QuickCodeEditor")
        End If

        CType(addInObject, IDTExtensibility2).OnBeginShutdown(custom)
        CType(addInObject, IDTExtensibility2).OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, custom)
        Return 0
    End Function

    ''' <summary>
    ''' Creates the add-in's class, found by its ProgId among the add-in assembly's classes.
    ''' </summary>
    Public Function CreateAddIn(ByVal progId As String) As Object
        For Each addInType As Type In Reflection.Assembly.Load("QuickCode").GetTypes()
            For Each attribute As Runtime.InteropServices.ProgIdAttribute In addInType.GetCustomAttributes(GetType(Runtime.InteropServices.ProgIdAttribute), False)
                If attribute.Value = progId Then Return Activator.CreateInstance(addInType)
            Next
        Next
        Throw New ApplicationException("No add-in has the ProgId " & progId)
    End Function

    ''' <summary>
    ''' Loads the add-in into the running host, as the Add-in Manager does after start-up.
    ''' </summary>
    Public Sub Connect(ByVal host As HostDTE, ByVal addInObject As Object)
        Dim custom As Array = New Object() {}
        CType(addInObject, IDTExtensibility2).OnConnection(host.AsDTE(), ext_ConnectMode.ext_cm_AfterStartup, _
            StandInProxy.Wrap(Of AddIn)(New HostAddIn(ADDIN_PROGID)), custom)
    End Sub

    ''' <summary>
    ''' Runs a command when the add-in reports it enabled, as the IDE does.
    ''' </summary>
    Public Sub Exec(ByVal addInObject As Object, ByVal commandName As String)
        Dim target As IDTCommandTarget = CType(addInObject, IDTCommandTarget)
        Dim status As vsCommandStatus = vsCommandStatus.vsCommandStatusUnsupported
        target.QueryStatus(commandName, vsCommandStatusTextWanted.vsCommandStatusTextWantedNone, status, Nothing)
        Dim enabled As Boolean = (status And vsCommandStatus.vsCommandStatusEnabled) <> 0
        Console.WriteLine(commandName & If(enabled, ": enabled", ": disabled"))
        If Not enabled Then Return
        Dim handled As Boolean = False
        target.Exec(commandName, vsCommandExecOption.vsCommandExecOptionDoDefault, Nothing, Nothing, handled)
    End Sub
End Module
