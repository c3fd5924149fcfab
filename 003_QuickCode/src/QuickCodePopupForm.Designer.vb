<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QuickCodePopupForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents qcGrid As QCListControl
    Friend WithEvents InsertButton As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxExpansion As Syncfusion.Windows.Forms.Edit.EditControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Label1 = New System.Windows.Forms.Label
        Me.qcGrid = New QuickCode.QCListControl
        Me.InsertButton = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.TextBoxExpansion = New Syncfusion.Windows.Forms.Edit.EditControl
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.TextBoxExpansion, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "&Matching QuickCodes:"
        '
        'qcGrid
        '
        Me.qcGrid.Anchor = ((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right))
        Me.qcGrid.DisplayMember = "Key"
        Me.qcGrid.IntegralHeight = False
        Me.qcGrid.Location = New System.Drawing.Point(3, 16)
        Me.qcGrid.Name = "qcGrid"
        Me.qcGrid.QuickCodeList = Nothing
        Me.qcGrid.Size = New System.Drawing.Size(473, 121)
        Me.qcGrid.TabIndex = 1
        Me.ToolTip.SetToolTip(Me.qcGrid, "Choose the QuickCode to insert into the text editor here")
        Me.qcGrid.ValueMember = "Key"
        '
        'InsertButton
        '
        Me.InsertButton.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.InsertButton.Location = New System.Drawing.Point(328, 385)
        Me.InsertButton.Name = "InsertButton"
        Me.InsertButton.Size = New System.Drawing.Size(68, 24)
        Me.InsertButton.TabIndex = 4
        Me.InsertButton.Text = "Insert"
        Me.ToolTip.SetToolTip(Me.InsertButton, "Insert the current expansion into the text editor")
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(400, 385)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(76, 24)
        Me.ButtonCancel.TabIndex = 5
        Me.ButtonCancel.Text = "Cancel"
        Me.ToolTip.SetToolTip(Me.ButtonCancel, "Close this window, leave source line unchanged")
        '
        'Label2
        '
        Me.Label2.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Location = New System.Drawing.Point(0, 144)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "&Expansion:"
        '
        'TextBoxExpansion
        '
        Me.TextBoxExpansion.Anchor = (((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right))
        Me.TextBoxExpansion.AutoIndent = True
        Me.TextBoxExpansion.BackColor = System.Drawing.SystemColors.Window
        Me.TextBoxExpansion.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TextBoxExpansion.ContextMenuEnabled = False
        Me.TextBoxExpansion.CurrentColumn = 1
        Me.TextBoxExpansion.CurrentLine = 1
        Me.TextBoxExpansion.CurrentPosition = New System.Drawing.Point(1, 1)
        Me.TextBoxExpansion.FileOpened = Nothing
        Me.TextBoxExpansion.GraphicsCompositingQuality = System.Drawing.Drawing2D.CompositingQuality.Default
        Me.TextBoxExpansion.GraphicsInterpolationMode = System.Drawing.Drawing2D.InterpolationMode.Default
        Me.TextBoxExpansion.GraphicsSmoothingMode = System.Drawing.Drawing2D.SmoothingMode.Default
        Me.TextBoxExpansion.GraphicsTextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
        Me.TextBoxExpansion.Location = New System.Drawing.Point(3, 160)
        Me.TextBoxExpansion.Margin = New System.Windows.Forms.Padding(0)
        Me.TextBoxExpansion.Name = "TextBoxExpansion"
        Me.TextBoxExpansion.ReadOnly = True
        Me.TextBoxExpansion.ShowCollapse = False
        Me.TextBoxExpansion.ShowHorizontalSplitters = False
        Me.TextBoxExpansion.ShowLineNumbers = False
        Me.TextBoxExpansion.ShowMarkers = False
        Me.TextBoxExpansion.ShowVerticalSplitters = False
        Me.TextBoxExpansion.ShowWhitespaces = False
        Me.TextBoxExpansion.Size = New System.Drawing.Size(473, 216)
        Me.TextBoxExpansion.TabIndex = 3
        Me.TextBoxExpansion.TabSize = 1
        Me.TextBoxExpansion.TabStop = False
        Me.TextBoxExpansion.Text = "edtCode"
        Me.ToolTip.SetToolTip(Me.TextBoxExpansion, "The expansion of the selected QuickCode")
        Me.TextBoxExpansion.TransferFocusOnTab = True
        Me.TextBoxExpansion.UserMarginRightWidth = 0
        '
        'QuickCodePopupForm
        '
        Me.AcceptButton = Me.InsertButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(480, 414)
        Me.Controls.Add(Me.TextBoxExpansion)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.InsertButton)
        Me.Controls.Add(Me.qcGrid)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 360)
        Me.Name = "QuickCodePopupForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "QuickCode"
        CType(Me.TextBoxExpansion, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
End Class
