Partial Class OptionsForm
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
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dateFormatComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents okButton As System.Windows.Forms.Button
    Friend WithEvents closeButton As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents exampleLabel As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ToolTipProvider As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents AutoExpandRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ManualExpandRadioButton As System.Windows.Forms.RadioButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBoxLanguage = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dateFormatComboBox = New System.Windows.Forms.ComboBox()
        Me.okButton = New System.Windows.Forms.Button()
        Me.closeButton = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.exampleLabel = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ToolTipProvider = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ManualExpandRadioButton = New System.Windows.Forms.RadioButton()
        Me.AutoExpandRadioButton = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(24, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Default &language:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ComboBoxLanguage
        '
        Me.ComboBoxLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLanguage.Location = New System.Drawing.Point(120, 6)
        Me.ComboBoxLanguage.Name = "ComboBoxLanguage"
        Me.ComboBoxLanguage.Size = New System.Drawing.Size(184, 21)
        Me.ComboBoxLanguage.TabIndex = 1
        Me.ToolTipProvider.SetToolTip(Me.ComboBoxLanguage, "The default language for adding new or midifying existing QuickCodes")
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(40, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Date &format:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dateFormatComboBox
        '
        Me.dateFormatComboBox.Items.AddRange(New Object() {"d/MM/yyyy", "d/MMM/yyyy", "d/MMMM/yyyy", "dd/MM/yyyy", "dd/MMM/yyyy", "dd/MMMM/yyyy"})
        Me.dateFormatComboBox.Location = New System.Drawing.Point(120, 30)
        Me.dateFormatComboBox.Name = "dateFormatComboBox"
        Me.dateFormatComboBox.Size = New System.Drawing.Size(184, 21)
        Me.dateFormatComboBox.TabIndex = 3
        Me.ToolTipProvider.SetToolTip(Me.dateFormatComboBox, "The date fornat to use when expanding #DATE#")
        '
        'okButton
        '
        Me.okButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.okButton.Location = New System.Drawing.Point(152, 120)
        Me.okButton.Name = "okButton"
        Me.okButton.Size = New System.Drawing.Size(72, 24)
        Me.okButton.TabIndex = 8
        Me.okButton.Text = "OK"
        '
        'closeButton
        '
        Me.closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.closeButton.Location = New System.Drawing.Point(232, 120)
        Me.closeButton.Name = "closeButton"
        Me.closeButton.Size = New System.Drawing.Size(72, 24)
        Me.closeButton.TabIndex = 9
        Me.closeButton.Text = "Cancel"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(24, 96)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Example:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'exampleLabel
        '
        Me.exampleLabel.Location = New System.Drawing.Point(120, 96)
        Me.exampleLabel.Name = "exampleLabel"
        Me.exampleLabel.Size = New System.Drawing.Size(152, 16)
        Me.exampleLabel.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(120, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(184, 32)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "TIP: Pick a date format from the list or type your own."
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.ManualExpandRadioButton, Me.AutoExpandRadioButton})
        Me.GroupBox1.Location = New System.Drawing.Point(40, 144)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(304, 80)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "QuickCode expansion:"
        Me.GroupBox1.Visible = False
        '
        'ManualExpandRadioButton
        '
        Me.ManualExpandRadioButton.Location = New System.Drawing.Point(8, 48)
        Me.ManualExpandRadioButton.Name = "ManualExpandRadioButton"
        Me.ManualExpandRadioButton.Size = New System.Drawing.Size(280, 16)
        Me.ManualExpandRadioButton.TabIndex = 1
        Me.ManualExpandRadioButton.Text = "&Manual (when you press Alt+Q)"
        '
        'AutoExpandRadioButton
        '
        Me.AutoExpandRadioButton.Location = New System.Drawing.Point(8, 24)
        Me.AutoExpandRadioButton.Name = "AutoExpandRadioButton"
        Me.AutoExpandRadioButton.Size = New System.Drawing.Size(280, 16)
        Me.AutoExpandRadioButton.TabIndex = 0
        Me.AutoExpandRadioButton.Text = "&Automatic (when you press Enter)"
        '
        'OptionsForm
        '
        Me.AcceptButton = Me.okButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.closeButton
        Me.ClientSize = New System.Drawing.Size(314, 151)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox1, Me.Label4, Me.exampleLabel, Me.Label3, Me.closeButton, Me.dateFormatComboBox, Me.Label1, Me.Label2, Me.ComboBoxLanguage, Me.okButton})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OptionsForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "QuickCode options"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
