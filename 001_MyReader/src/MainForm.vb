''' <summary>
''' The main window: an address box and a Read button above a split view that lists the feed's
''' entries on one side and shows the selected entry's text on the other.
''' </summary>
Public Class MainForm

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        viewSplitContainer.Orientation = My.Settings.ViewOrientation
        viewSplitContainer.SplitterDistance = My.Settings.ViewSplitterDistance
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        My.Settings.ViewOrientation = viewSplitContainer.Orientation
        My.Settings.ViewSplitterDistance = viewSplitContainer.SplitterDistance
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' The address is a URL or a file path. An error is shown, and the entries already listed stay.
    ''' </summary>
    Private Sub readButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles readButton.Click
        Try
            entriesListBox.DataSource = My.Blogs.Read(addressTextBox.Text).Entries
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub entriesListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles entriesListBox.SelectedIndexChanged
        Dim entry As MyBlogs.FeedEntry = TryCast(entriesListBox.SelectedItem, MyBlogs.FeedEntry)
        If entry IsNot Nothing Then entryTextBox.Text = entry.Description
    End Sub

    Private Sub orientationButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles orientationButton.Click
        If viewSplitContainer.Orientation = Orientation.Vertical Then
            viewSplitContainer.Orientation = Orientation.Horizontal
        Else
            viewSplitContainer.Orientation = Orientation.Vertical
        End If
    End Sub

    Private Sub publishButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles publishButton.Click
        Using dialog As New PublishForm
            dialog.ShowDialog(Me)
        End Using
    End Sub
End Class
