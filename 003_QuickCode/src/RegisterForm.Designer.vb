Partial Class RegisterForm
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
    Friend WithEvents licenseCodeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents okButton As System.Windows.Forms.Button
    Friend WithEvents VersionLabel As System.Windows.Forms.Label
    Friend WithEvents cancelBtn As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.okButton = New System.Windows.Forms.Button
        Me.licenseCodeTextBox = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.LinkLabel = New System.Windows.Forms.LinkLabel
        Me.VersionLabel = New System.Windows.Forms.Label
        Me.cancelBtn = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'okButton
        '
        Me.okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.okButton.Location = New System.Drawing.Point(176, 368)
        Me.okButton.Name = "okButton"
        Me.okButton.Size = New System.Drawing.Size(80, 24)
        Me.okButton.TabIndex = 1
        Me.okButton.Text = "OK"
        '
        'licenseCodeTextBox
        '
        Me.licenseCodeTextBox.Location = New System.Drawing.Point(8, 88)
        Me.licenseCodeTextBox.Multiline = True
        Me.licenseCodeTextBox.Name = "licenseCodeTextBox"
        Me.licenseCodeTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.licenseCodeTextBox.Size = New System.Drawing.Size(336, 272)
        Me.licenseCodeTextBox.TabIndex = 0
        Me.licenseCodeTextBox.WordWrap = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 72)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(272, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Paste your &license into the box below:"
        '
        'LinkLabel
        '
        Me.LinkLabel.Location = New System.Drawing.Point(8, 40)
        Me.LinkLabel.Name = "LinkLabel"
        Me.LinkLabel.Size = New System.Drawing.Size(336, 19)
        Me.LinkLabel.TabIndex = 4
        Me.LinkLabel.TabStop = True
        Me.LinkLabel.Text = "http://licensing.example/register.aspx"
        Me.LinkLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'VersionLabel
        '
        Me.VersionLabel.Location = New System.Drawing.Point(8, 0)
        Me.VersionLabel.Name = "VersionLabel"
        Me.VersionLabel.Size = New System.Drawing.Size(336, 40)
        Me.VersionLabel.TabIndex = 3
        Me.VersionLabel.Text = "QuickCode.NET 2005 is shareware. Licenses can be obtained at the following locati" & _
            "on:"
        Me.VersionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.VersionLabel.UseMnemonic = False
        '
        'cancelBtn
        '
        Me.cancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancelBtn.Location = New System.Drawing.Point(264, 368)
        Me.cancelBtn.Name = "cancelBtn"
        Me.cancelBtn.Size = New System.Drawing.Size(80, 24)
        Me.cancelBtn.TabIndex = 2
        Me.cancelBtn.Text = "Cancel"
        '
        'RegisterForm
        '
        Me.AcceptButton = Me.okButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cancelBtn
        Me.ClientSize = New System.Drawing.Size(354, 399)
        Me.Controls.Add(Me.cancelBtn)
        Me.Controls.Add(Me.VersionLabel)
        Me.Controls.Add(Me.LinkLabel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.licenseCodeTextBox)
        Me.Controls.Add(Me.okButton)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RegisterForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Register QuickCode"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
