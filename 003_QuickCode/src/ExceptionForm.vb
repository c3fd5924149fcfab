Partial Public Class ExceptionForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub UpdateLayout()
        ' Setting ClientSize below raises Resize, which calls back in here; this flag stops that
        ' re-entry.
        Static updateInProgress As Boolean = False
        'if we're already in the process of updating the layout, don't bother going in again
        'infinite recursion is always bad
        If updateInProgress Then Exit Sub
        'set the flag to indicate that we're doing the update
        updateInProgress = True
        Dim oldVisible As Boolean = detailsTextBox.Visible
        Try
            'reset all the anchoring to top
            messageTextBox.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left
            ' Plain Top/Left anchors keep the boxes from stretching while the form is resized
            ' below; full anchoring is restored afterwards.
            detailsTextBox.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left

            Dim g As Drawing.Graphics = CreateGraphics()
            ' Measure at 90% of the box width with a 2000 height cap, e.g. a width of 264 measures
            ' at 237.6.
            Dim sz As SizeF = New SizeF(messageTextBox.ClientSize.Width * 0.9F, 2000)
            Dim newSize As SizeF = g.MeasureString(messageTextBox.Text, messageTextBox.Font, sz)
            g.Dispose()
            ' Pad the measured height by 10%, e.g. 13 becomes 14.
            messageTextBox.ClientSize = New Size(messageTextBox.ClientSize.Width, CType(newSize.Height * 1.1, Integer))

            If oldVisible Then
                detailsTextBox.Location = New Point(messageTextBox.Left, messageTextBox.Bottom + 10)
                'autoscrollbars does not work well with the control being resized vertically
                detailsTextBox.ClientSize = New Size(ClientSize.Width - 10 - 10, detailsTextBox.ClientSize.Height)
                ' The buttons are anchored Bottom/Right, so growing the form carries them below
                ' the details.
                ClientSize = New Size(ClientSize.Width, detailsTextBox.Bottom + 10 + 10 + okButton.Height)
            Else
                ClientSize = New Size(ClientSize.Width, messageTextBox.Bottom + 10 + 10 + okButton.Height)
            End If

            messageTextBox.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
            detailsTextBox.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Catch
        Finally
            ' Cleared in Finally so an exception cannot block every later layout.
            updateInProgress = False
        End Try
    End Sub

    Private Sub messageTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles messageTextBox.TextChanged
        UpdateLayout()
    End Sub

    Private Sub detailsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles detailsButton.Click
        If detailsTextBox.Visible Then
            detailsTextBox.Visible = False
            detailsButton.Text = "&Details >>>"
        Else
            detailsTextBox.Visible = True
            ' Each reopen resets the height to 300.
            detailsTextBox.Height = 300
            detailsButton.Text = "<<< &Details"
        End If
        UpdateLayout()
    End Sub

    Private Sub ExceptionForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        UpdateLayout()
    End Sub

End Class
