''' <summary>
''' Publishes a post to the user's blog. The account fields come from My.Settings and are saved
''' back there when the post is published.
''' </summary>
Public Class PublishForm

    Private Sub PublishForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        protocolComboBox.Items.AddRange([Enum].GetNames(GetType(MyBlogs.PublishFormat)))
        urlTextBox.Text = My.Settings.PublishUrl
        blogIdTextBox.Text = My.Settings.BlogID
        userTextBox.Text = My.Settings.UserId
        passwordTextBox.Text = My.Settings.Password
        protocolComboBox.SelectedItem = My.Settings.Protocol
    End Sub

    ''' <summary>
    ''' With no blog id the URL is the blog's page, from which the endpoint and the id are taken;
    ''' else the URL is the endpoint. An error is shown and the dialog stays open.
    ''' </summary>
    Private Sub publishButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles publishButton.Click
        My.Settings.PublishUrl = urlTextBox.Text
        My.Settings.BlogID = blogIdTextBox.Text
        My.Settings.UserId = userTextBox.Text
        My.Settings.Password = passwordTextBox.Text
        My.Settings.Protocol = protocolComboBox.Text
        My.Settings.Save()
        Try
            Dim format As MyBlogs.PublishFormat = CType([Enum].Parse(GetType(MyBlogs.PublishFormat), My.Settings.Protocol), MyBlogs.PublishFormat)
            If My.Settings.BlogID = String.Empty Then
                My.Blogs.PublishEntry(format, My.Settings.PublishUrl, My.Settings.UserId, My.Settings.Password, titleTextBox.Text, textTextBox.Text)
            Else
                My.Blogs.PublishEntry(format, My.Settings.PublishUrl, My.Settings.BlogID, My.Settings.UserId, My.Settings.Password, titleTextBox.Text, textTextBox.Text)
            End If
            Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
