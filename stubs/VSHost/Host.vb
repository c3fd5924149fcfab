' Stand-in for Visual Studio, which is not on these machines and is not rebuilt. These plain
' classes do the host's part for an add-in, and only as far as the add-in calls it: commands,
' the Tools menu, key bindings, the text editor's options, and one text document, loaded from a
' file, that really is edited through its selection and edit points. Each is reached through
' the real EnvDTE / CommandBars interface by StandInProxy.
Imports Microsoft.VisualStudio.CommandBars

Public Class HostDTE
    Private ReadOnly m_commands As New HostCommands()
    Private ReadOnly m_commandBars As New HostCommandBars()
    Private ReadOnly m_properties As New Dictionary(Of String, HostProperties)
    Private m_document As HostDocument

    ''' <summary>
    ''' The host as the add-in sees it.
    ''' </summary>
    Public Function AsDTE() As DTE
        Return StandInProxy.Wrap(Of DTE)(Me)
    End Function

    Public Sub Open(ByVal fileName As String)
        m_document = New HostDocument(fileName)
    End Sub

    Public ReadOnly Property Document As HostDocument
        Get
            Return m_document
        End Get
    End Property

    Public ReadOnly Property ActiveWindow As Object
        Get
            If m_document Is Nothing Then Return Nothing
            ' Any open document makes a document window the active one here. The IDE's
            ' ActiveWindow is whichever window has focus, which may be a tool window.
            Return New HostWindow()
        End Get
    End Property

    Public ReadOnly Property ActiveDocument As Object
        Get
            Return m_document
        End Get
    End Property

    Public ReadOnly Property Commands As HostCommands
        Get
            Return m_commands
        End Get
    End Property

    Public ReadOnly Property CommandBars As HostCommandBars
        Get
            Return m_commandBars
        End Get
    End Property

    ''' <summary>
    ''' The options pages; "TextEditor" pages hold each language's InsertTabs, IndentSize and
    ''' IndentStyle, at the editor's defaults: four spaces, smart indenting.
    ''' </summary>
    Public ReadOnly Property Properties(ByVal Category As String, ByVal Page As String) As HostProperties
        Get
            Dim key As String = Category & "\" & Page
            If Not m_properties.ContainsKey(key) Then
                ' Every category and page pair gets its own copy of the same three text editor
                ' values, created on first use. The IDE throws for a category or page it does not
                ' know.
                m_properties(key) = New HostProperties(New Dictionary(Of String, Object) From {
                    {"InsertTabs", False}, {"IndentSize", 4}, {"IndentStyle", vsIndentStyle.vsIndentStyleSmart}})
            End If
            Return m_properties(key)
        End Get
    End Property

    Public ReadOnly Property Events As HostEvents
        Get
            Return New HostEvents()
        End Get
    End Property
End Class

Public Class HostAddIn
    Public Sub New(ByVal progId As String)
        Me.ProgID = progId
    End Sub

    Public ReadOnly Property ProgID As String
End Class

Public Class HostWindow
    Public ReadOnly Property Type As vsWindowType
        Get
            Return vsWindowType.vsWindowTypeDocument
        End Get
    End Property
End Class

Public Class HostEvents
    Public ReadOnly Property TextEditorEvents(ByVal TextDocumentFilter As TextDocument) As HostTextEditorEvents
        Get
            ' The document filter is ignored, and a new object is returned on every call.
            Return New HostTextEditorEvents()
        End Get
    End Property
End Class

''' <summary>
''' Raises no events: nothing in the stand-in edits text behind the add-in's back.
''' </summary>
Public Class HostTextEditorEvents
End Class

Public Class HostCommands
    Private ReadOnly m_commands As New List(Of HostCommand)

    ''' <summary>
    ''' As in the IDE, a command's full name is the add-in's ProgID, ".", and its name; adding one
    ''' that exists already throws.
    ''' </summary>
    Public Function AddNamedCommand(ByVal AddInInstance As AddIn, ByVal Name As String, ByVal ButtonText As String, ByVal Tooltip As String, ByVal MSOButton As Boolean, ByVal Bitmap As Integer, ByRef ContextUIGUIDs As Object(), ByVal vsCommandDisabledFlagsValue As Integer) As HostCommand
        Dim fullName As String = AddInInstance.ProgID & "." & Name
        If Item(fullName) IsNot Nothing Then
            Throw New ArgumentException("Command '" & fullName & "' already exists")
        End If
        Dim command As New HostCommand(fullName, ButtonText)
        m_commands.Add(command)
        Return command
    End Function

    Public Function Item(ByVal fullName As String) As HostCommand
        ' An unknown name gives Nothing here, and Program and the tests check for Nothing. The
        ' IDE's Commands.Item throws instead.
        Return m_commands.Find(Function(c) c.Name = fullName)
    End Function

    Public Function GetEnumerator() As IEnumerator
        Return m_commands.ConvertAll(Function(c) StandInProxy.Wrap(Of Command)(c)).GetEnumerator()
    End Function
End Class

Public Class HostCommand
    Public Sub New(ByVal name As String, ByVal buttonText As String)
        Me.Name = name
        Me.ButtonText = buttonText
    End Sub

    Public ReadOnly Property Name As String
    Public ReadOnly Property ButtonText As String
    Public Property Bindings As Object = New Object() {}

    Public Function AddControl(ByVal Owner As Object, ByVal Position As Integer) As Object
        Dim control As New HostCommandBarControl(ButtonText)
        CType(StandInProxy.Unwrap(Owner), HostCommandBar).Controls.Items.Insert(Position - 1, control)
        Return StandInProxy.Wrap(Of CommandBarControl)(control)
    End Function
End Class

Public Class HostCommandBars
    Private ReadOnly m_bars As New Dictionary(Of String, HostCommandBar)

    Default Public ReadOnly Property Item(ByVal name As Object) As Object
        Get
            Return StandInProxy.Wrap(Of CommandBar)(Bar(CStr(name)))
        End Get
    End Property

    Public Function Bar(ByVal name As String) As HostCommandBar
        ' An unknown bar name creates an empty bar, where the IDE's CommandBars collection raises
        ' an error.
        If Not m_bars.ContainsKey(name) Then m_bars(name) = New HostCommandBar()
        Return m_bars(name)
    End Function
End Class

Public Class HostCommandBar
    Public ReadOnly Property Controls As New HostCommandBarControls()
End Class

Public Class HostCommandBarControls
    Public ReadOnly Items As New List(Of HostCommandBarControl)

    Public Function GetEnumerator() As IEnumerator
        Return Items.ConvertAll(Function(c) StandInProxy.Wrap(Of CommandBarControl)(c)).GetEnumerator()
    End Function
End Class

Public Class HostCommandBarControl
    Public Sub New(ByVal caption As String)
        Me.Caption = caption
    End Sub

    Public Property Caption As String
End Class

Public Class HostProperties
    Private ReadOnly m_values As Dictionary(Of String, Object)

    Public Sub New(ByVal values As Dictionary(Of String, Object))
        m_values = values
    End Sub

    Public Function Item(ByVal index As Object) As HostProperty
        ' Any name gives a property here. Reading the Value of a name that is not in the
        ' dictionary throws KeyNotFoundException, and setting it adds the name.
        Return New HostProperty(m_values, CStr(index))
    End Function
End Class

Public Class HostProperty
    Private ReadOnly m_values As Dictionary(Of String, Object)

    Public Sub New(ByVal values As Dictionary(Of String, Object), ByVal name As String)
        m_values = values
        Me.Name = name
    End Sub

    Public ReadOnly Property Name As String

    Public Property Value As Object
        Get
            Return m_values(Name)
        End Get
        Set(ByVal value As Object)
            m_values(Name) = value
        End Set
    End Property
End Class

''' <summary>
''' A text document held as lines; positions are a line and a column, both from 1.
''' </summary>
Public Class HostDocument
    Private ReadOnly m_fileName As String
    Private ReadOnly m_newLine As String
    Private ReadOnly m_selection As HostSelection
    Public Lines As List(Of String)

    Public Sub New(ByVal fileName As String)
        m_fileName = fileName
        Dim text As String = IO.File.ReadAllText(fileName)
        m_newLine = If(text.Contains(vbCrLf), vbCrLf, vbLf)
        Lines = New List(Of String)(text.Replace(vbCrLf, vbLf).Split(CChar(vbLf)))
        m_selection = New HostSelection(Me)
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return IO.Path.GetFileName(m_fileName)
        End Get
    End Property

    ''' <summary>
    ''' The IDE's name for the file's language, taken from its extension.
    ''' </summary>
    Public ReadOnly Property Language As String
        Get
            Select Case IO.Path.GetExtension(m_fileName).ToLower()
                Case ".cs" : Return "CSharp"
                Case ".vb" : Return "Basic"
                Case ".htm", ".html", ".aspx" : Return "HTML"
                Case ".xml" : Return "XML"
                Case Else : Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property Selection As Object
        Get
            Return StandInProxy.Wrap(Of TextSelection)(m_selection)
        End Get
    End Property

    Public ReadOnly Property HostSelection As HostSelection
        Get
            Return m_selection
        End Get
    End Property

    Public Sub Save()
        IO.File.WriteAllText(m_fileName, String.Join(m_newLine, Lines))
    End Sub

    Friend Function Text() As String
        Return String.Join(vbLf, Lines)
    End Function

    Friend Function Offset(ByVal line As Integer, ByVal column As Integer) As Integer
        Dim result As Integer = 0
        For i As Integer = 0 To line - 2
            result += Lines(i).Length + 1
        Next
        Return result + column - 1
    End Function

    ''' <summary>
    ''' Replaces the text between two offsets and returns the offset after the new text.
    ''' </summary>
    Friend Function Replace(ByVal startOffset As Integer, ByVal endOffset As Integer, ByVal newText As String) As Integer
        newText = newText.Replace(vbCrLf, vbLf)
        Dim whole As String = Text()
        whole = whole.Substring(0, startOffset) & newText & whole.Substring(endOffset)
        Lines = New List(Of String)(whole.Split(CChar(vbLf)))
        Return startOffset + newText.Length
    End Function

    Friend Function PointAt(ByVal offset As Integer) As HostPoint
        Dim line As Integer = 1
        Do While offset > Lines(line - 1).Length
            offset -= Lines(line - 1).Length + 1
            line += 1
        Loop
        Return New HostPoint(Me, line, offset + 1)
    End Function
End Class

''' <summary>
''' A text point, virtual point or edit point.
''' </summary>
Public Class HostPoint
    Private ReadOnly m_document As HostDocument

    Public Sub New(ByVal document As HostDocument, ByVal line As Integer, ByVal column As Integer)
        m_document = document
        Me.Line = line
        LineCharOffset = column
    End Sub

    Public Property Line As Integer
    Public Property LineCharOffset As Integer

    Public ReadOnly Property LineLength As Integer
        Get
            Return m_document.Lines(Line - 1).Length
        End Get
    End Property

    Public Function CreateEditPoint() As HostPoint
        Return New HostPoint(m_document, Line, LineCharOffset)
    End Function

    Public Sub StartOfLine()
        LineCharOffset = 1
    End Sub

    Public Function GetText(ByVal PointOrCount As Object) As String
        Dim start As Integer = m_document.Offset(Line, LineCharOffset)
        ' Only a character count is accepted. An EditPoint argument, which the IDE's GetText also
        ' takes, fails the CInt conversion here.
        Return m_document.Text().Substring(start, CInt(PointOrCount)).Replace(vbLf, vbCrLf)
    End Function

    Public Sub Insert(ByVal Text As String)
        Dim point As HostPoint = m_document.PointAt(m_document.Replace(m_document.Offset(Line, LineCharOffset), m_document.Offset(Line, LineCharOffset), Text))
        Line = point.Line
        LineCharOffset = point.LineCharOffset
    End Sub
End Class

''' <summary>
''' The caret (active point) and the anchor; the selected text lies between them.
''' </summary>
Public Class HostSelection
    Private ReadOnly m_document As HostDocument
    Private m_anchor As HostPoint
    Private m_active As HostPoint

    Public Sub New(ByVal document As HostDocument)
        m_document = document
        m_anchor = New HostPoint(document, 1, 1)
        m_active = New HostPoint(document, 1, 1)
    End Sub

    Public ReadOnly Property AnchorPoint As HostPoint
        Get
            Return m_anchor.CreateEditPoint()
        End Get
    End Property

    Public ReadOnly Property ActivePoint As HostPoint
        Get
            Return m_active.CreateEditPoint()
        End Get
    End Property

    Public ReadOnly Property BottomPoint As HostPoint
        Get
            Return If(StartOffset() = ActiveOffset(), m_anchor, m_active).CreateEditPoint()
        End Get
    End Property

    Private Function ActiveOffset() As Integer
        Return m_document.Offset(m_active.Line, m_active.LineCharOffset)
    End Function

    Private Function AnchorOffset() As Integer
        Return m_document.Offset(m_anchor.Line, m_anchor.LineCharOffset)
    End Function

    Private Function StartOffset() As Integer
        Return Math.Min(ActiveOffset(), AnchorOffset())
    End Function

    Private Sub MoveTo(ByVal line As Integer, ByVal column As Integer, ByVal extend As Boolean)
        m_active = New HostPoint(m_document, line, column)
        If Not extend Then m_anchor = m_active.CreateEditPoint()
    End Sub

    Public Sub MoveToLineAndOffset(ByVal Line As Integer, ByVal Offset As Integer, ByVal Extend As Boolean)
        MoveTo(Line, Offset, Extend)
    End Sub

    Public Sub GotoLine(ByVal Line As Integer, ByVal [Select] As Boolean)
        MoveTo(Line, 1, False)
        If [Select] Then MoveTo(Line, m_active.LineLength + 1, True)
    End Sub

    Public Sub StartOfLine(ByVal Format As vsStartOfLineOptions, ByVal Extend As Boolean)
        Dim column As Integer = 1
        If Format = vsStartOfLineOptions.vsStartOfLineOptionsFirstText Then
            Dim text As String = m_document.Lines(m_active.Line - 1)
            column = text.Length - text.TrimStart().Length + 1
        End If
        MoveTo(m_active.Line, column, Extend)
    End Sub

    Public Sub EndOfLine(ByVal Extend As Boolean)
        MoveTo(m_active.Line, m_active.LineLength + 1, Extend)
    End Sub

    ''' <summary>
    ''' Replaces the selected text, as typing does; the caret then stands after the new text, or
    ''' before it with vsInsertFlagsCollapseToStart.
    ''' </summary>
    Public Sub Insert(ByVal Text As String, ByVal vsInsertFlagsCollapseToEndValue As Integer)
        Dim start As Integer = StartOffset()
        Dim after As Integer = m_document.Replace(start, Math.Max(ActiveOffset(), AnchorOffset()), Text)
        ' Only a flag value equal to vsInsertFlagsCollapseToStart is honoured. Any other value
        ' collapses to the end, including vsInsertFlagsContainNewText, which in the IDE leaves the
        ' new text selected.
        Dim caret As HostPoint = m_document.PointAt(If(vsInsertFlagsCollapseToEndValue = vsInsertFlags.vsInsertFlagsCollapseToStart, start, after))
        MoveTo(caret.Line, caret.LineCharOffset, False)
    End Sub

    ''' <summary>
    ''' Deletes the selected text, or Count characters after the caret when none is selected.
    ''' </summary>
    Public Sub Delete(ByVal Count As Integer)
        Dim start As Integer = StartOffset()
        Dim [end] As Integer = Math.Max(ActiveOffset(), AnchorOffset())
        If start = [end] Then [end] = start + Count
        Dim caret As HostPoint = m_document.PointAt(m_document.Replace(start, [end], ""))
        MoveTo(caret.Line, caret.LineCharOffset, False)
    End Sub
End Class
