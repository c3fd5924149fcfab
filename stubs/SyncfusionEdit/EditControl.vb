' Stand-in for the editor control of Syncfusion's Essential Edit, which no registry serves here.
' It holds and edits plain text in a multi-line TextBox; the display settings are plain
' properties, and colouring, which is rendering, is not done.
Namespace Syncfusion.Windows.Forms.Edit

    Public Class EditControl
        Inherits TextBox
        Implements System.ComponentModel.ISupportInitialize

        Public Sub New()
            Multiline = True
            AcceptsReturn = True
            AcceptsTab = True
            WordWrap = False
            ScrollBars = System.Windows.Forms.ScrollBars.Both
        End Sub

        ''' <summary>
        ''' Lines are numbered from 1. An empty text is one empty line.
        ''' </summary>
        Public ReadOnly Property PhysicalLineCount() As Integer
            Get
                Return TextLines().Length
            End Get
        End Property

        Public Function GetLineText(ByVal lineNumber As Integer) As String
            Return TextLines()(lineNumber - 1)
        End Function

        Private Function TextLines() As String()
            Return Text.Replace(vbCrLf, vbLf).Split(CChar(vbLf))
        End Function

        Public Sub ResetUndoInfo()
            ClearUndo()
        End Sub

        Public Sub NewFile()
            Text = ""
            ClearUndo()
        End Sub

        ''' <summary>
        ''' Colouring is rendering, which the stand-in does not do.
        ''' </summary>
        Public Sub ResetColoring(ByVal language As Implementation.Config.ConfigLanguage)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public Property AutoIndent As Boolean
        Public Property ContextMenuEnabled As Boolean = True
        Public Property CurrentColumn As Integer = 1
        Public Property CurrentLine As Integer = 1
        Public Property CurrentPosition As Point = New Point(1, 1)
        Public Property FileOpened As String
        Public Property GraphicsCompositingQuality As Drawing2D.CompositingQuality
        Public Property GraphicsInterpolationMode As Drawing2D.InterpolationMode
        Public Property GraphicsSmoothingMode As Drawing2D.SmoothingMode
        Public Property GraphicsTextRenderingHint As Text.TextRenderingHint
        Public Property ShowCollapse As Boolean
        Public Property ShowHorizontalSplitters As Boolean
        Public Property ShowLineNumbers As Boolean
        Public Property ShowMarkers As Boolean
        Public Property ShowVerticalSplitters As Boolean
        Public Property ShowWhitespaces As Boolean
        Public Property TabSize As Integer = 4
        Public Property TransferFocusOnTab As Boolean
        Public Property TransparentSelection As Boolean
        Public Property UserMarginRightWidth As Integer
        Public Property UseTabs As Boolean
    End Class

End Namespace
