<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DummySFForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.EditControl1 = New Syncfusion.Windows.Forms.Edit.EditControl
        CType(Me.EditControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'EditControl1
        '
        Me.EditControl1.AutoIndent = True
        Me.EditControl1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.EditControl1.CurrentColumn = 1
        Me.EditControl1.CurrentLine = 1
        Me.EditControl1.CurrentPosition = New System.Drawing.Point(1, 1)
        Me.EditControl1.FileOpened = Nothing
        Me.EditControl1.GraphicsCompositingQuality = System.Drawing.Drawing2D.CompositingQuality.Default
        Me.EditControl1.GraphicsInterpolationMode = System.Drawing.Drawing2D.InterpolationMode.Default
        Me.EditControl1.GraphicsSmoothingMode = System.Drawing.Drawing2D.SmoothingMode.Default
        Me.EditControl1.GraphicsTextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
        Me.EditControl1.Location = New System.Drawing.Point(32, 12)
        Me.EditControl1.Name = "EditControl1"
        Me.EditControl1.ShowCollapse = True
        Me.EditControl1.ShowHorizontalSplitters = True
        Me.EditControl1.ShowLineNumbers = True
        Me.EditControl1.ShowMarkers = True
        Me.EditControl1.ShowVerticalSplitters = True
        Me.EditControl1.ShowWhitespaces = False
        Me.EditControl1.Size = New System.Drawing.Size(248, 231)
        Me.EditControl1.TabIndex = 0
        Me.EditControl1.TabSize = 2
        Me.EditControl1.Text = "EditControl1"
        Me.EditControl1.TransferFocusOnTab = True
        Me.EditControl1.UserMarginRightWidth = 100
        '
        'DummySFForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.EditControl1)
        Me.Name = "DummySFForm"
        Me.Text = "DummySFForm"
        CType(Me.EditControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EditControl1 As Syncfusion.Windows.Forms.Edit.EditControl
End Class
