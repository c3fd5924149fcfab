Partial Public Class ExceptionForm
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

    Friend WithEvents detailsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents okButton As System.Windows.Forms.Button
    Friend WithEvents detailsButton As System.Windows.Forms.Button
    Friend WithEvents messageTextBox As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.detailsTextBox = New System.Windows.Forms.TextBox()
        Me.okButton = New System.Windows.Forms.Button()
        Me.detailsButton = New System.Windows.Forms.Button()
        Me.messageTextBox = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'detailsTextBox
        '
        Me.detailsTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.detailsTextBox.Location = New System.Drawing.Point(8, 32)
        Me.detailsTextBox.Multiline = True
        Me.detailsTextBox.Name = "detailsTextBox"
        Me.detailsTextBox.ReadOnly = True
        Me.detailsTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.detailsTextBox.Size = New System.Drawing.Size(376, 24)
        Me.detailsTextBox.TabIndex = 1
        Me.detailsTextBox.Text = ""
        Me.detailsTextBox.Visible = False
        '
        'okButton
        '
        Me.okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.okButton.Location = New System.Drawing.Point(112, 32)
        Me.okButton.Name = "okButton"
        Me.okButton.Size = New System.Drawing.Size(64, 24)
        Me.okButton.TabIndex = 2
        Me.okButton.Text = "OK"
        '
        'detailsButton
        '
        Me.detailsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.detailsButton.Location = New System.Drawing.Point(184, 32)
        Me.detailsButton.Name = "detailsButton"
        Me.detailsButton.Size = New System.Drawing.Size(88, 24)
        Me.detailsButton.TabIndex = 3
        Me.detailsButton.Text = "&Details >>>"
        '
        'messageTextBox
        '
        Me.messageTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.messageTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.messageTextBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.messageTextBox.Location = New System.Drawing.Point(8, 8)
        Me.messageTextBox.Multiline = True
        Me.messageTextBox.Name = "messageTextBox"
        Me.messageTextBox.ReadOnly = True
        Me.messageTextBox.Size = New System.Drawing.Size(264, 16)
        Me.messageTextBox.TabIndex = 4
        Me.messageTextBox.Text = ""
        '
        'ExceptionForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(280, 61)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.messageTextBox, Me.detailsButton, Me.okButton, Me.detailsTextBox})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ExceptionForm"
        Me.Text = "(auto)"
        Me.ResumeLayout(False)

    End Sub

End Class
