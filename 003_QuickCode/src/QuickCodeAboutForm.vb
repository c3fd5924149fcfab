Imports ALROTRA.Util

''' <summary>
''' About dialog: the add-in's name and version, and OK.
''' </summary>
Friend Class QuickCodeAboutForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents NameLabel As System.Windows.Forms.Label
    Friend WithEvents VersionLabel As System.Windows.Forms.Label
    Friend WithEvents OKButton As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The version text is set after InitializeComponent, because VersionLabel exists only once
        ' that method has created it.
        VersionLabel.Text = "Version " & AssemblyUtil.GetAssemblyVersionString()
    End Sub

    Private Sub InitializeComponent()
        Me.NameLabel = New System.Windows.Forms.Label
        Me.VersionLabel = New System.Windows.Forms.Label
        Me.OKButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.NameLabel.Location = New System.Drawing.Point(12, 12)
        Me.NameLabel.Size = New System.Drawing.Size(260, 20)
        Me.NameLabel.Text = "QuickCode"
        Me.NameLabel.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.VersionLabel.Location = New System.Drawing.Point(12, 40)
        Me.VersionLabel.Size = New System.Drawing.Size(260, 16)
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(192, 68)
        Me.OKButton.Size = New System.Drawing.Size(80, 24)
        Me.OKButton.Text = "OK"
        Me.AcceptButton = Me.OKButton
        Me.CancelButton = Me.OKButton
        Me.ClientSize = New System.Drawing.Size(284, 100)
        Me.Controls.Add(Me.NameLabel)
        Me.Controls.Add(Me.VersionLabel)
        Me.Controls.Add(Me.OKButton)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "QuickCodeAboutForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About QuickCode"
        Me.ResumeLayout(False)
    End Sub
End Class
