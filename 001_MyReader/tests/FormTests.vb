Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' xUnit builds a new instance for each test and calls Dispose after it, so each test gets its own
''' MainForm, not yet shown.
''' </summary>
Public Class FormTests
    Implements IDisposable

    Private ReadOnly form As New MainForm

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    <Fact>
    Public Sub MainFormOpensWithTheViewInSettings()
        ' These are set before Show because MainForm_Load copies them into the split container
        ' when the form first appears.
        Settings.Default.ViewOrientation = Orientation.Vertical
        Settings.Default.ViewSplitterDistance = 200
        form.Show()
        Assert.Equal(Orientation.Vertical, form.viewSplitContainer.Orientation)
        Assert.Equal(200, form.viewSplitContainer.SplitterDistance)
    End Sub

    <Fact>
    Public Sub ReadListsTheEntriesAndShowsTheSelectedText()
        Dim path As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(path, "<rss version=""2.0""><channel><title>Blog</title>" &
            "<item><title>First</title><description>One</description></item>" &
            "<item><title>Second</title><description>Two</description></item></channel></rss>")
        form.Show()
        form.addressTextBox.Text = path
        form.readButton.PerformClick()
        Assert.Equal({"First", "Second"}, form.entriesListBox.Items.Cast(Of MyBlogs.FeedEntry).Select(Function(e) e.Title).ToArray())
        ' Setting SelectedIndex raises SelectedIndexChanged, whose handler shows that entry's
        ' Description. Index 1 is the second item.
        form.entriesListBox.SelectedIndex = 1
        Assert.Equal("Two", form.entryTextBox.Text)
    End Sub

    <Fact>
    Public Sub SwitchedViewIsSavedOnClosingAndBackAtTheNextStart()
        Settings.Default.ViewOrientation = Orientation.Horizontal
        Settings.Default.ViewSplitterDistance = 250
        form.Show()
        ' The click flips Horizontal to Vertical. Close then raises FormClosing, which stores the
        ' view and saves it.
        form.orientationButton.PerformClick()
        form.Close()
        ' Reload rereads the saved values, so the check fails unless closing really saved them.
        Settings.Default.Reload()
        Assert.Equal(Orientation.Vertical, Settings.Default.ViewOrientation)
        Using again As New MainForm
            again.Show()
            Assert.Equal(Orientation.Vertical, again.viewSplitContainer.Orientation)
            Assert.Equal(250, again.viewSplitContainer.SplitterDistance)
        End Using
    End Sub

    <Fact>
    Public Sub PublishDialogPublishesToTheBlog()
        Dim server As Stubs.BlogServer = StartBlogServer()
        Settings.Default.PublishUrl = server.Url & "blogs/myblog/default.aspx"
        ' An empty BlogID makes the dialog call the overload without a blog id, which treats the
        ' URL as the blog's page.
        Settings.Default.BlogID = ""
        Settings.Default.UserId = "ann"
        Settings.Default.Password = "secret"
        Settings.Default.Protocol = "MetaWebLog"
        Using dialog As New PublishForm
            dialog.Show()
            dialog.titleTextBox.Text = "Hello"
            dialog.textTextBox.Text = "From the dialog"
            dialog.publishButton.PerformClick()
            Assert.Equal({"myblog", "Hello", "From the dialog"}, server.Posts("1"))
            ' Close runs only after PublishEntry returns without throwing, so a hidden dialog
            ' means no error occurred.
            Assert.False(dialog.Visible)
        End Using
        server.Stop()
    End Sub
End Class
