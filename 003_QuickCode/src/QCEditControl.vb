' Hosts one tab per QuickCode language, each holding a code editor, read-only by default, that
' shows either a QuickCode's expansion template or the result of expanding a source line. The
' constructor builds the tabs and editors in language order and keeps the editors in a list whose
' indices match the tab indices, and every lookup relies on that. Assigning QuickCode loads each
' language's template when the control is unlocked, and leaving an editor while unlocked writes
' its text back. Expand fills all editors with results for a source line, and selecting a tab
' updates Language and raises SelectedLanguageChanged.
Imports QuickCodeLib
Imports Syncfusion.Windows.Forms.Edit

Public Class QCEditControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Editors in the same order as the tab pages, so a tab index is also an index into this list.
    ''' </summary>
    Private m_editControls As New ArrayList
    ''' <summary>
    ''' Holds the configured language until a tab selection change replaces it; the Language setter
    ''' never writes it directly.
    ''' </summary>
    Private currentLanguage As QuickCodeLanguage = QuickCodeConfig.Language
    Private m_quickcode As QuickCodeLib.QuickCode
    Private Const defaultReadOnly As Boolean = True
    Private Const defaultEditTabStop As Boolean = False

    Public Event SelectedLanguageChanged(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New()
        MyBase.New()


        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Removes any designer-made pages so that page i and editor i both belong to language i.
        LanguageTabControl.TabPages.Clear()
        For i As Integer = 0 To QuickCodeLib.QuickCode.LanguageCount - 1
            Dim lang As QuickCodeLanguage = QuickCodeLib.QuickCode.Language(i)
            Dim newPage As New TabPage(lang.Name)
            LanguageTabControl.TabPages.Add(newPage)
            Dim newEditControl As New EditControl
            newEditControl.ShowLineNumbers = False
            newEditControl.Dock = DockStyle.Fill
            newEditControl.BackColor = SystemColors.Window
            newEditControl.ContextMenuEnabled = False
            newEditControl.ForeColor = SystemColors.WindowText
            newEditControl.UserMarginRightWidth = 0
            newEditControl.ShowHorizontalSplitters = False
            newEditControl.ShowVerticalSplitters = False
            newEditControl.ShowMarkers = False
            newEditControl.ShowCollapse = False
            newEditControl.TransferFocusOnTab = False
            newEditControl.TransparentSelection = False
            ' Tag holds the language key, used to read and write this editor's expansion and to
            ' find its language again.
            newEditControl.Tag = lang.Key
            newEditControl.UseTabs = False
            newEditControl.ShowWhitespaces = False
            newEditControl.TabSize = 1
            newEditControl.BorderStyle = BorderStyle.Fixed3D
            newEditControl.Margin = New Padding(0)
            ' Starts read-only and out of the tab order, matching the defaultReadOnly and
            ' defaultEditTabStop values given to the designer.
            newEditControl.ReadOnly = True
            newEditControl.TabStop = False
            newEditControl.NewFile()
            ' Languages without a coloring config keep the editor's default coloring.
            If Not IsNothing(lang.Config) Then
                newEditControl.ResetColoring(lang.Config)
            End If
            newEditControl.Font = New System.Drawing.Font("Lucida Console", 9, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))

            newPage.Controls.Add(newEditControl)
            m_editControls.Add(newEditControl)
            newPage.Tag = lang.Key
            ' Leaving an editor saves its text into the current QuickCode through
            ' EditControl_Leave.
            AddHandler newEditControl.Leave, AddressOf EditControl_Leave
        Next

    End Sub

    Private Function GetText(ByVal ec As EditControl) As String
        Dim i As Integer
        GetText = ""
        For i = 1 To ec.PhysicalLineCount
            If i > 1 Then
                GetText = GetText & vbCrLf & ec.GetLineText(i)
            Else
                GetText = ec.GetLineText(1)
            End If
        Next
        GetText = GetText.Replace("%{", "%%").Replace("}%", "%%")
    End Function

    Public Sub UpdateQuickCode(ByVal ec As EditControl)
        ' Stores the editor text as the expansion for the language key in its Tag, then clears
        ' undo history so the saved text becomes the starting point for further edits.
        m_quickcode.Expansion(ec.Tag) = GetText(ec)
        ec.ResetUndoInfo()
    End Sub

    Private Sub EditControl_Leave(ByVal sender As Object, ByVal e As EventArgs)
        ' Locked editors cannot have been edited and may hold results written by Expand rather
        ' than templates, so nothing is written back.
        If Locked Then Exit Sub
        Dim ec As EditControl = sender
        UpdateQuickCode(ec)
    End Sub

#Region " Windows Form Designer generated code "

#End Region

    Friend Property QuickCode() As QuickCodeLib.QuickCode
        Get
            Return m_quickcode
        End Get
        Set(ByVal Value As QuickCodeLib.QuickCode)
            m_quickcode = Value
            ' When locked, only the reference is stored and the editors keep their current text;
            ' templates are loaded only into an unlocked control.
            If Locked Then
                Exit Property
            End If
            For i As Integer = 0 To QuickCodeLib.QuickCode.LanguageCount - 1
                Dim lang As QuickCodeLanguage = QuickCodeLib.QuickCode.Language(i)
                Dim ec As EditControl = Me.EditControl(lang)
                ec.Text = m_quickcode.Expansion(lang.Key)
            Next
        End Set
    End Property

    Friend Property Language() As QuickCodeLanguage
        Get
            Return currentLanguage
        End Get
        Set(ByVal Value As QuickCodeLanguage)
            ' Only selects the matching tab; currentLanguage follows through
            ' LanguageTabControl_SelectedIndexChanged, and a language with no tab throws from
            ' TabIndexForLanguage.
            LanguageTabControl.SelectedTab = LanguageTabControl.TabPages(TabIndexForLanguage(Value))
        End Set
    End Property
    ''' <summary>
    ''' Finds the tab whose Tag equals the language key; because tabs and editors share order, the
    ''' same index also addresses the editor list.
    ''' </summary>
    Private Function TabIndexForLanguage(ByVal language As QuickCodeLanguage) As Integer
        For i As Integer = 0 To LanguageTabControl.TabPages.Count - 1
            If LanguageTabControl.TabPages(i).Tag.ToString = language.Key Then
                Return i
            End If
        Next
        Throw New ApplicationException("Language not found: " & language.Name)
    End Function

    <System.ComponentModel.Browsable(False)> _
    Default Public ReadOnly Property EditControl(ByVal index As Integer) As EditControl
        Get
            Return m_editControls(index)
        End Get
    End Property
    <System.ComponentModel.Browsable(False)> _
    Default Public ReadOnly Property EditControl(ByVal language As QuickCodeLanguage) As EditControl
        Get
            Return Me.EditControl(TabIndexForLanguage(language))
        End Get
    End Property

    <System.ComponentModel.DefaultValue(defaultReadOnly)> _
    Public Property Locked() As Boolean
        Get
            ' The setter gives every editor the same ReadOnly value, so the first editor stands
            ' for all of them; EditTabStop below uses the same rule.
            Return Me.EditControl(0).ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            For i As Integer = 0 To m_editControls.Count - 1
                Me.EditControl(i).ReadOnly = Value
            Next
        End Set
    End Property

    <System.ComponentModel.DefaultValue(defaultEditTabStop)> _
    Public Property EditTabStop() As Boolean
        Get
            Return Me.EditControl(0).TabStop
        End Get
        Set(ByVal Value As Boolean)
            For i As Integer = 0 To m_editControls.Count - 1
                Me.EditControl(i).TabStop = Value
            Next
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
   Public ReadOnly Property CurrentEditControl() As EditControl
        Get
            ' The selected tab's index picks the editor, relying on tabs and editors sharing
            ' order.
            Return Me.EditControl(LanguageTabControl.SelectedIndex)
        End Get
    End Property

    Public Sub Expand(ByVal sourceText As String)
        ' Without a QuickCode there is nothing to expand, and the editors are left unchanged.
        If m_quickcode Is Nothing Then Exit Sub
        Dim matched As Boolean
        Dim result As QuickCodeLib.QuickCodeResult
        ' Matching is checked once and the result is reused for every language.
        matched = m_quickcode.Matches(sourceText)
        For Each ec As Syncfusion.Windows.Forms.Edit.EditControl In m_editControls
            ' Undo history is cleared before and after the text is replaced, so the generated text
            ' leaves nothing to undo.
            ec.ResetUndoInfo()
            ' For each editor, an empty template gives a notice, a matching source gives that
            ' language's expansion, and a non-matching source gives a mismatch notice, so an empty
            ' template takes precedence over a mismatch.
            If m_quickcode.Expansion(ec.Tag.ToString) = "" Then
                ec.Text = "No expansion available for this language"
            ElseIf matched Then
                result = m_quickcode.Expand(sourceText, QuickCodeLib.QuickCode.GetLanguageByKey(ec.Tag.ToString))
                ec.Text = result.ToString
            Else
                ec.Text = "Source text does not match QuickCode pattern"
            End If
            ec.ResetUndoInfo()
        Next
    End Sub

    Private Sub LanguageTabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LanguageTabControl.SelectedIndexChanged
        ' Skips the case with no pages, where there is no selected tab whose Tag could supply a
        ' language key.
        If LanguageTabControl.TabPages.Count > 0 Then
            currentLanguage = QuickCodeLib.QuickCode.GetLanguageByKey(LanguageTabControl.SelectedTab.Tag)
            RaiseEvent SelectedLanguageChanged(Me, New EventArgs)
        End If
    End Sub
End Class
