Partial Class QuickCodeDetailsForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents TestButton As System.Windows.Forms.Button
    Friend WithEvents TextBoxPattern As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PriorityTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents qcEdit As QCEditControl
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBoxPattern = New System.Windows.Forms.TextBox
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.OKButton = New System.Windows.Forms.Button
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.TestButton = New System.Windows.Forms.Button
        Me.PriorityTextBox = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.qcEdit = New QCEditControl
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "&Pattern:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBoxPattern
        '
        Me.TextBoxPattern.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxPattern.Location = New System.Drawing.Point(112, 32)
        Me.TextBoxPattern.Name = "TextBoxPattern"
        Me.TextBoxPattern.Size = New System.Drawing.Size(504, 21)
        Me.TextBoxPattern.TabIndex = 3
        Me.TextBoxPattern.Text = ""
        Me.ToolTip.SetToolTip(Me.TextBoxPattern, "The pattern this QuickCode must 'match'")
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescriptionTextBox.Location = New System.Drawing.Point(112, 8)
        Me.DescriptionTextBox.Name = "DescriptionTextBox"
        Me.DescriptionTextBox.Size = New System.Drawing.Size(504, 21)
        Me.DescriptionTextBox.TabIndex = 1
        Me.DescriptionTextBox.Text = ""
        Me.ToolTip.SetToolTip(Me.DescriptionTextBox, "A description of this QuickCode. This description must be unique")
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "&Description:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.Location = New System.Drawing.Point(464, 456)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(72, 24)
        Me.OKButton.TabIndex = 10
        Me.OKButton.Text = "&OK"
        Me.ToolTip.SetToolTip(Me.OKButton, "Save the QuickCode and close this window")
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(544, 456)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(72, 24)
        Me.CancelBtn.TabIndex = 11
        Me.CancelBtn.Text = "Cancel"
        Me.ToolTip.SetToolTip(Me.CancelBtn, "Do NOT save the QuickCode and close this window")
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(8, 376)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(608, 72)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Hint: use ""%%name%%"" for arguments. Append "":u"" to make first character in repla" & _
        "cement upper case, "":U"" to convert to all upper case. Use "":l"" and "":L"" for lower " & _
        "case. Use ""%."" for cursor position. Indent using a single space. Use ""#DATE#"" for c" & _
        "urrent date and ""#USER#"" for current user name. Use ""#LINE#"" for the current line."
        Me.Label4.UseMnemonic = False
        '
        'TestButton
        '
        Me.TestButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TestButton.Location = New System.Drawing.Point(8, 456)
        Me.TestButton.Name = "TestButton"
        Me.TestButton.Size = New System.Drawing.Size(72, 24)
        Me.TestButton.TabIndex = 9
        Me.TestButton.Text = "&Test"
        Me.ToolTip.SetToolTip(Me.TestButton, "Test this QuickCode")
        '
        'PriorityTextBox
        '
        Me.PriorityTextBox.Location = New System.Drawing.Point(112, 54)
        Me.PriorityTextBox.MaxLength = 2
        Me.PriorityTextBox.Name = "PriorityTextBox"
        Me.PriorityTextBox.Size = New System.Drawing.Size(48, 21)
        Me.PriorityTextBox.TabIndex = 5
        Me.PriorityTextBox.Text = "50"
        Me.PriorityTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip.SetToolTip(Me.PriorityTextBox, "The priority of this QuickCode")
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(48, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "P&riority:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(168, 56)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(152, 16)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "(0 is lowest, 99 is highest)"
        '
        'qcEdit
        '
        Me.qcEdit.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.qcEdit.EditTabStop = True
        Me.qcEdit.Location = New System.Drawing.Point(0, 80)
        Me.qcEdit.Name = "qcEdit"
        Me.qcEdit.Size = New System.Drawing.Size(624, 296)
        Me.qcEdit.TabIndex = 7
        Me.ToolTip.SetToolTip(Me.qcEdit, "The expansion for the current source line")
        '
        'QuickCodeDetailsForm
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(624, 486)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.qcEdit, Me.Label5, Me.PriorityTextBox, Me.Label3, Me.TestButton, Me.Label4, Me.CancelBtn, Me.OKButton, Me.DescriptionTextBox, Me.Label2, Me.TextBoxPattern, Me.Label1})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "QuickCodeDetailsForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "QuickCode details"
        Me.ResumeLayout(False)

    End Sub

End Class
