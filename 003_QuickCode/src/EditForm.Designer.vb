Partial Class EditForm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            RemoveHandler Application.Idle, AddressOf Application_Idle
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
        Me.components = New System.ComponentModel.Container
        Me.Label1 = New System.Windows.Forms.Label
        Me.NewButton = New System.Windows.Forms.Button
        Me.EditButton = New System.Windows.Forms.Button
        Me.DeleteButton = New System.Windows.Forms.Button
        Me.OKButton = New System.Windows.Forms.Button
        Me.AboutButton = New System.Windows.Forms.Button
        Me.ImportButton = New System.Windows.Forms.Button
        Me.ImportFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.ButtonTest = New System.Windows.Forms.Button
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.CopyButton = New System.Windows.Forms.Button
        Me.PasteButton = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.qcGrid = New QCListControl
        Me.HlpButton = New System.Windows.Forms.Button
        Me.optionsButton = New System.Windows.Forms.Button
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.registerButton = New System.Windows.Forms.Button
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel
        Me.HelpProvider = New System.Windows.Forms.HelpProvider
        Me.Label2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(4, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(176, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "&QuickCodes:"
        '
        'NewButton
        '
        Me.NewButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewButton.Location = New System.Drawing.Point(499, 16)
        Me.NewButton.Name = "NewButton"
        Me.NewButton.Size = New System.Drawing.Size(80, 24)
        Me.NewButton.TabIndex = 2
        Me.NewButton.Text = "&New..."
        Me.ToolTip.SetToolTip(Me.NewButton, "Add a new QuickCode to the list")
        '
        'EditButton
        '
        Me.EditButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditButton.Enabled = False
        Me.EditButton.Location = New System.Drawing.Point(499, 40)
        Me.EditButton.Name = "EditButton"
        Me.EditButton.Size = New System.Drawing.Size(80, 24)
        Me.EditButton.TabIndex = 3
        Me.EditButton.Text = "&Edit..."
        Me.ToolTip.SetToolTip(Me.EditButton, "Edit the currently selected QuickCode")
        '
        'DeleteButton
        '
        Me.DeleteButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteButton.Enabled = False
        Me.DeleteButton.Location = New System.Drawing.Point(499, 104)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(80, 24)
        Me.DeleteButton.TabIndex = 5
        Me.DeleteButton.Text = "&Delete..."
        Me.ToolTip.SetToolTip(Me.DeleteButton, "Delete the currently selected QuickCodes")
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.Location = New System.Drawing.Point(499, 372)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(80, 24)
        Me.OKButton.TabIndex = 14
        Me.OKButton.Text = "OK"
        Me.ToolTip.SetToolTip(Me.OKButton, "Save the list of QuickCodes and close this window")
        '
        'AboutButton
        '
        Me.AboutButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider.SetHelpString(Me.AboutButton, "")
        Me.AboutButton.Location = New System.Drawing.Point(499, 280)
        Me.AboutButton.Name = "AboutButton"
        Me.HelpProvider.SetShowHelp(Me.AboutButton, True)
        Me.AboutButton.Size = New System.Drawing.Size(80, 24)
        Me.AboutButton.TabIndex = 11
        Me.AboutButton.Text = "&About..."
        Me.ToolTip.SetToolTip(Me.AboutButton, "Show version information")
        '
        'ImportButton
        '
        Me.ImportButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImportButton.Location = New System.Drawing.Point(499, 144)
        Me.ImportButton.Name = "ImportButton"
        Me.ImportButton.Size = New System.Drawing.Size(80, 24)
        Me.ImportButton.TabIndex = 6
        Me.ImportButton.Text = "&Import..."
        Me.ToolTip.SetToolTip(Me.ImportButton, "Select a file to import QuickCodes from")
        '
        'ImportFileDialog
        '
        Me.ImportFileDialog.DefaultExt = "xml"
        Me.ImportFileDialog.FileName = "QuickCode.xml"
        Me.ImportFileDialog.Filter = "XML files (*.xml)|*.xml|All files (*.*)|*.*"
        Me.ImportFileDialog.RestoreDirectory = True
        Me.ImportFileDialog.Title = "Import QuickCodes"
        '
        'ButtonTest
        '
        Me.ButtonTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonTest.Location = New System.Drawing.Point(499, 64)
        Me.ButtonTest.Name = "ButtonTest"
        Me.ButtonTest.Size = New System.Drawing.Size(80, 24)
        Me.ButtonTest.TabIndex = 4
        Me.ButtonTest.Text = "&Test"
        Me.ToolTip.SetToolTip(Me.ButtonTest, "Test the currently selected QuickCode")
        '
        'CopyButton
        '
        Me.CopyButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CopyButton.Location = New System.Drawing.Point(499, 168)
        Me.CopyButton.Name = "CopyButton"
        Me.CopyButton.Size = New System.Drawing.Size(80, 24)
        Me.CopyButton.TabIndex = 7
        Me.CopyButton.Text = "&Copy"
        Me.ToolTip.SetToolTip(Me.CopyButton, "Copy selected QuickCodes to clipboard (Helps you exchange QuickCodes)")
        '
        'PasteButton
        '
        Me.PasteButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PasteButton.Location = New System.Drawing.Point(499, 192)
        Me.PasteButton.Name = "PasteButton"
        Me.PasteButton.Size = New System.Drawing.Size(80, 24)
        Me.PasteButton.TabIndex = 8
        Me.PasteButton.Text = "&Paste"
        Me.ToolTip.SetToolTip(Me.PasteButton, "Paste QuickCodes from clipboard (Helps you exchange QuickCodes)")
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(499, 348)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(80, 24)
        Me.ButtonCancel.TabIndex = 13
        Me.ButtonCancel.Text = "Cancel"
        Me.ToolTip.SetToolTip(Me.ButtonCancel, "Close this window. You will be warned if there are unsaved changes")
        '
        'qcGrid
        '
        Me.qcGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.qcGrid.DisplayMember = "Key"
        Me.qcGrid.IntegralHeight = False
        Me.qcGrid.Location = New System.Drawing.Point(2, 23)
        Me.qcGrid.Name = "qcGrid"
        Me.qcGrid.QuickCodeList = Nothing
        Me.qcGrid.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.qcGrid.Size = New System.Drawing.Size(491, 345)
        Me.qcGrid.TabIndex = 1
        Me.ToolTip.SetToolTip(Me.qcGrid, "The available QuickCodes")
        Me.qcGrid.ValueMember = "Key"
        '
        'HlpButton
        '
        Me.HlpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider.SetHelpNavigator(Me.HlpButton, System.Windows.Forms.HelpNavigator.TableOfContents)
        Me.HlpButton.Location = New System.Drawing.Point(499, 304)
        Me.HlpButton.Name = "HlpButton"
        Me.HelpProvider.SetShowHelp(Me.HlpButton, True)
        Me.HlpButton.Size = New System.Drawing.Size(80, 24)
        Me.HlpButton.TabIndex = 12
        Me.HlpButton.Text = "&Help"
        Me.ToolTip.SetToolTip(Me.HlpButton, "Show Help for QuickCode")
        '
        'optionsButton
        '
        Me.optionsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optionsButton.Location = New System.Drawing.Point(499, 232)
        Me.optionsButton.Name = "optionsButton"
        Me.optionsButton.Size = New System.Drawing.Size(80, 24)
        Me.optionsButton.TabIndex = 9
        Me.optionsButton.Text = "&Options..."
        Me.ToolTip.SetToolTip(Me.optionsButton, "Show options for QuickCode")
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel1.Location = New System.Drawing.Point(64, 376)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(120, 16)
        Me.LinkLabel1.TabIndex = 15
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "The QuickCode Forum"
        Me.ToolTip.SetToolTip(Me.LinkLabel1, "The QuickCode Forum is a free online exchange for QuickCodes")
        Me.LinkLabel1.UseMnemonic = False
        '
        'registerButton
        '
        Me.registerButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.registerButton.Location = New System.Drawing.Point(499, 256)
        Me.registerButton.Name = "registerButton"
        Me.registerButton.Size = New System.Drawing.Size(80, 24)
        Me.registerButton.TabIndex = 10
        Me.registerButton.Text = "&Register..."
        Me.ToolTip.SetToolTip(Me.registerButton, "Allows you to enter your registration code")
        '
        'LinkLabel2
        '
        Me.LinkLabel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel2.Location = New System.Drawing.Point(200, 376)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(112, 16)
        Me.LinkLabel2.TabIndex = 16
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "QuickCode support"
        Me.ToolTip.SetToolTip(Me.LinkLabel2, "Browse the QuickCode support forum")
        Me.LinkLabel2.UseMnemonic = False
        '
        'HelpProvider
        '
        Me.HelpProvider.HelpNamespace = "QuickCode.chm"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(8, 376)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 16)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Go to:"
        '
        'EditForm
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(587, 397)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LinkLabel2)
        Me.Controls.Add(Me.registerButton)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.optionsButton)
        Me.Controls.Add(Me.HlpButton)
        Me.Controls.Add(Me.qcGrid)
        Me.Controls.Add(Me.PasteButton)
        Me.Controls.Add(Me.CopyButton)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonTest)
        Me.Controls.Add(Me.ImportButton)
        Me.Controls.Add(Me.AboutButton)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.DeleteButton)
        Me.Controls.Add(Me.EditButton)
        Me.Controls.Add(Me.NewButton)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(416, 420)
        Me.Name = "EditForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "QuickCode Editor"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents NewButton As System.Windows.Forms.Button
    Friend WithEvents EditButton As System.Windows.Forms.Button
    Friend WithEvents DeleteButton As System.Windows.Forms.Button
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents ImportButton As System.Windows.Forms.Button
    Friend WithEvents ImportFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents AboutButton As System.Windows.Forms.Button
    Friend WithEvents ButtonTest As System.Windows.Forms.Button
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents CopyButton As System.Windows.Forms.Button
    Friend WithEvents PasteButton As System.Windows.Forms.Button
    Friend WithEvents qcGrid As QCListControl
    Friend WithEvents HlpButton As System.Windows.Forms.Button
    Friend WithEvents optionsButton As System.Windows.Forms.Button
    Friend WithEvents HelpProvider As System.Windows.Forms.HelpProvider
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents registerButton As System.Windows.Forms.Button
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
