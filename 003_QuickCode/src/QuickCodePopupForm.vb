' Dialog that lists QuickCodes and previews the selected one's expansion. The caller sets
' ExceptionHandler, Source, Language and QuickCodeList before showing the form, because on load
' the first item is selected and previewed using those values. Each selection change expands the
' chosen QuickCode against Source for Language into the preview. Insert, or a double-click while
' Insert is enabled, stores the selection in QuickCode and closes with OK.
Imports QuickCodeLib

Friend Class QuickCodePopupForm
    Inherits System.Windows.Forms.Form

    Private m_exceptionHandler As ALROTRA.Util.ExceptionHandler
    Friend Property ExceptionHandler() As ALROTRA.Util.ExceptionHandler
        Get
            Return m_exceptionHandler
        End Get
        Set(ByVal Value As ALROTRA.Util.ExceptionHandler)
            m_exceptionHandler = Value
        End Set
    End Property


    Private m_quickCode As QuickCodeLib.QuickCode
    Public ReadOnly Property QuickCode() As QuickCodeLib.QuickCode
        Get
            Return m_quickCode
        End Get
    End Property

    Private m_source As String
    Public Property Source() As String
        Get
            Return m_source
        End Get
        Set(ByVal Value As String)
            m_source = Value
        End Set
    End Property

    Private m_language As QuickCodeLanguage
    Friend Property Language() As QuickCodeLanguage
        Get
            Return m_language
        End Get
        Set(ByVal Value As QuickCodeLanguage)
            m_language = Value
            ' Coloring is reset only when the language supplies a config; otherwise the preview
            ' keeps its current coloring.
            If Not IsNothing(Value.Config) Then
                TextBoxExpansion.ResetColoring(Value.Config)
            End If
        End Set
    End Property
    'Pass the array of quickcodes that match the source line and build the list
    Friend WriteOnly Property QuickCodeList() As QuickCodeLib.QuickCodeList
        Set(ByVal Value As QuickCodeLib.QuickCodeList)
            ' Binds the list, allows a single selection, and sets Insert's enabled state for
            ' whatever is selected after binding.
            qcGrid.QuickCodeList = Value

            qcGrid.SelectionMode = SelectionMode.One
            UpdateUI()
        End Set
    End Property


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub


    Private Sub UpdateUI()
        ' Insert is enabled only while an item is selected.
        InsertButton.Enabled = Not IsNothing(qcGrid.SelectedItem)
    End Sub

    Private Sub InsertButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsertButton.Click
        m_quickCode = qcGrid.SelectedQuickCode
        ' Keeps the choice for the caller to read through QuickCode; setting DialogResult closes a
        ' form shown modally.
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub qcGrid_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles qcGrid.SelectedValueChanged
        Try
            If Not IsNothing(qcGrid.SelectedQuickCode) Then
                ' Any error from the expansion is passed to ExceptionHandler, so that property
                ' must be set before selections happen.
                Dim s As String = qcGrid.SelectedQuickCode.Expand(m_source, m_language).ToString
                TextBoxExpansion.Text = s

                TextBoxExpansion.ResetUndoInfo()

                qcGrid.Focus()
            End If
            UpdateUI()
        Catch ex As Exception
            ExceptionHandler.Handle("Error handling selection change", ex)
        End Try
    End Sub

    Private Sub QuickCodePopupForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBoxExpansion.ShowLineNumbers = False
        'Select the first item if there are items in the list
        If qcGrid.QuickCodeList.Count > 0 Then
            Me.Visible = True
            ' Going through -1 makes index 0 a real change, so SelectedValueChanged fires and the
            ' first preview appears even if that item was already selected.
            qcGrid.SelectedIndex = -1
            qcGrid.SelectedIndex = 0
        End If
    End Sub

    Private Sub qcGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles qcGrid.DoubleClick
        ' A double-click inserts only when Insert is enabled, which means an item is selected.
        If InsertButton.Enabled Then
            InsertButton.PerformClick()
        End If
    End Sub

End Class
