<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QCEditControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        'Clean-up
        For Each ec As Syncfusion.Windows.Forms.Edit.EditControl In m_editControls
            ec.ResetUndoInfo()
            RemoveHandler ec.Leave, AddressOf EditControl_Leave
        Next
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents LanguageTabControl As System.Windows.Forms.TabControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LanguageTabControl = New System.Windows.Forms.TabControl
        Me.SuspendLayout()
        '
        'LanguageTabControl
        '
        Me.LanguageTabControl.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.LanguageTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LanguageTabControl.Location = New System.Drawing.Point(0, 0)
        Me.LanguageTabControl.Name = "LanguageTabControl"
        Me.LanguageTabControl.SelectedIndex = 0
        Me.LanguageTabControl.Size = New System.Drawing.Size(320, 312)
        Me.LanguageTabControl.TabIndex = 2
        Me.LanguageTabControl.Tag = ""
        '
        'QCEditControl
        '
        Me.Controls.Add(Me.LanguageTabControl)
        Me.Name = "QCEditControl"
        Me.Size = New System.Drawing.Size(320, 312)
        Me.ResumeLayout(False)

    End Sub
End Class
