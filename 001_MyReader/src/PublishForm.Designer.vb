<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PublishForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.titleLabel = New System.Windows.Forms.Label
        Me.titleTextBox = New System.Windows.Forms.TextBox
        Me.textLabel = New System.Windows.Forms.Label
        Me.textTextBox = New System.Windows.Forms.TextBox
        Me.urlLabel = New System.Windows.Forms.Label
        Me.urlTextBox = New System.Windows.Forms.TextBox
        Me.blogIdLabel = New System.Windows.Forms.Label
        Me.blogIdTextBox = New System.Windows.Forms.TextBox
        Me.userLabel = New System.Windows.Forms.Label
        Me.userTextBox = New System.Windows.Forms.TextBox
        Me.passwordLabel = New System.Windows.Forms.Label
        Me.passwordTextBox = New System.Windows.Forms.TextBox
        Me.protocolLabel = New System.Windows.Forms.Label
        Me.protocolComboBox = New System.Windows.Forms.ComboBox
        Me.publishButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'titleLabel
        '
        Me.titleLabel.AutoSize = True
        Me.titleLabel.Location = New System.Drawing.Point(12, 15)
        Me.titleLabel.Name = "titleLabel"
        Me.titleLabel.Text = "Title"
        '
        'titleTextBox
        '
        Me.titleTextBox.Location = New System.Drawing.Point(90, 12)
        Me.titleTextBox.Name = "titleTextBox"
        Me.titleTextBox.Size = New System.Drawing.Size(370, 20)
        '
        'textLabel
        '
        Me.textLabel.AutoSize = True
        Me.textLabel.Location = New System.Drawing.Point(12, 41)
        Me.textLabel.Name = "textLabel"
        Me.textLabel.Text = "Text"
        '
        'textTextBox
        '
        Me.textTextBox.Location = New System.Drawing.Point(90, 38)
        Me.textTextBox.Name = "textTextBox"
        Me.textTextBox.Size = New System.Drawing.Size(370, 140)
        Me.textTextBox.Multiline = True
        Me.textTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        '
        'urlLabel
        '
        Me.urlLabel.AutoSize = True
        Me.urlLabel.Location = New System.Drawing.Point(12, 189)
        Me.urlLabel.Name = "urlLabel"
        Me.urlLabel.Text = "Blog URL"
        '
        'urlTextBox
        '
        Me.urlTextBox.Location = New System.Drawing.Point(90, 186)
        Me.urlTextBox.Name = "urlTextBox"
        Me.urlTextBox.Size = New System.Drawing.Size(370, 20)
        '
        'blogIdLabel
        '
        Me.blogIdLabel.AutoSize = True
        Me.blogIdLabel.Location = New System.Drawing.Point(12, 215)
        Me.blogIdLabel.Name = "blogIdLabel"
        Me.blogIdLabel.Text = "Blog ID"
        '
        'blogIdTextBox
        '
        Me.blogIdTextBox.Location = New System.Drawing.Point(90, 212)
        Me.blogIdTextBox.Name = "blogIdTextBox"
        Me.blogIdTextBox.Size = New System.Drawing.Size(370, 20)
        '
        'userLabel
        '
        Me.userLabel.AutoSize = True
        Me.userLabel.Location = New System.Drawing.Point(12, 241)
        Me.userLabel.Name = "userLabel"
        Me.userLabel.Text = "User"
        '
        'userTextBox
        '
        Me.userTextBox.Location = New System.Drawing.Point(90, 238)
        Me.userTextBox.Name = "userTextBox"
        Me.userTextBox.Size = New System.Drawing.Size(370, 20)
        '
        'passwordLabel
        '
        Me.passwordLabel.AutoSize = True
        Me.passwordLabel.Location = New System.Drawing.Point(12, 267)
        Me.passwordLabel.Name = "passwordLabel"
        Me.passwordLabel.Text = "Password"
        '
        'passwordTextBox
        '
        Me.passwordTextBox.Location = New System.Drawing.Point(90, 264)
        Me.passwordTextBox.Name = "passwordTextBox"
        Me.passwordTextBox.Size = New System.Drawing.Size(370, 20)
        Me.passwordTextBox.UseSystemPasswordChar = True
        '
        'protocolLabel
        '
        Me.protocolLabel.AutoSize = True
        Me.protocolLabel.Location = New System.Drawing.Point(12, 293)
        Me.protocolLabel.Name = "protocolLabel"
        Me.protocolLabel.Text = "Protocol"
        '
        'protocolComboBox
        '
        Me.protocolComboBox.Location = New System.Drawing.Point(90, 290)
        Me.protocolComboBox.Name = "protocolComboBox"
        Me.protocolComboBox.Size = New System.Drawing.Size(370, 21)
        Me.protocolComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'publishButton
        '
        Me.publishButton.Location = New System.Drawing.Point(385, 324)
        Me.publishButton.Name = "publishButton"
        Me.publishButton.Size = New System.Drawing.Size(75, 24)
        Me.publishButton.Text = "Publish"
        '
        'PublishForm
        '
        Me.AcceptButton = Me.publishButton
        Me.ClientSize = New System.Drawing.Size(472, 360)
        Me.Controls.Add(Me.titleLabel)
        Me.Controls.Add(Me.titleTextBox)
        Me.Controls.Add(Me.textLabel)
        Me.Controls.Add(Me.textTextBox)
        Me.Controls.Add(Me.urlLabel)
        Me.Controls.Add(Me.urlTextBox)
        Me.Controls.Add(Me.blogIdLabel)
        Me.Controls.Add(Me.blogIdTextBox)
        Me.Controls.Add(Me.userLabel)
        Me.Controls.Add(Me.userTextBox)
        Me.Controls.Add(Me.passwordLabel)
        Me.Controls.Add(Me.passwordTextBox)
        Me.Controls.Add(Me.protocolLabel)
        Me.Controls.Add(Me.protocolComboBox)
        Me.Controls.Add(Me.publishButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "PublishForm"
        Me.Text = "Publish a post"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents titleLabel As System.Windows.Forms.Label
    Friend WithEvents titleTextBox As System.Windows.Forms.TextBox
    Friend WithEvents textLabel As System.Windows.Forms.Label
    Friend WithEvents textTextBox As System.Windows.Forms.TextBox
    Friend WithEvents urlLabel As System.Windows.Forms.Label
    Friend WithEvents urlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents blogIdLabel As System.Windows.Forms.Label
    Friend WithEvents blogIdTextBox As System.Windows.Forms.TextBox
    Friend WithEvents userLabel As System.Windows.Forms.Label
    Friend WithEvents userTextBox As System.Windows.Forms.TextBox
    Friend WithEvents passwordLabel As System.Windows.Forms.Label
    Friend WithEvents passwordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents protocolLabel As System.Windows.Forms.Label
    Friend WithEvents protocolComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents publishButton As System.Windows.Forms.Button

End Class
