<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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
        Me.addressPanel = New System.Windows.Forms.Panel
        Me.addressTextBox = New System.Windows.Forms.TextBox
        Me.readButton = New System.Windows.Forms.Button
        Me.orientationButton = New System.Windows.Forms.Button
        Me.publishButton = New System.Windows.Forms.Button
        Me.viewSplitContainer = New System.Windows.Forms.SplitContainer
        Me.entriesListBox = New System.Windows.Forms.ListBox
        Me.entryTextBox = New System.Windows.Forms.TextBox
        Me.addressPanel.SuspendLayout()
        Me.viewSplitContainer.Panel1.SuspendLayout()
        Me.viewSplitContainer.Panel2.SuspendLayout()
        Me.viewSplitContainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'addressPanel
        '
        Me.addressPanel.Controls.Add(Me.addressTextBox)
        Me.addressPanel.Controls.Add(Me.readButton)
        Me.addressPanel.Controls.Add(Me.orientationButton)
        Me.addressPanel.Controls.Add(Me.publishButton)
        Me.addressPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.addressPanel.Location = New System.Drawing.Point(0, 0)
        Me.addressPanel.Size = New System.Drawing.Size(800, 32)
        Me.addressPanel.Name = "addressPanel"
        '
        'addressTextBox
        '
        Me.addressTextBox.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.addressTextBox.Location = New System.Drawing.Point(6, 6)
        Me.addressTextBox.Name = "addressTextBox"
        Me.addressTextBox.Size = New System.Drawing.Size(518, 20)
        '
        'readButton
        '
        Me.readButton.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.readButton.Location = New System.Drawing.Point(530, 4)
        Me.readButton.Name = "readButton"
        Me.readButton.Size = New System.Drawing.Size(75, 24)
        Me.readButton.Text = "Read"
        '
        'orientationButton
        '
        Me.orientationButton.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.orientationButton.Location = New System.Drawing.Point(611, 4)
        Me.orientationButton.Name = "orientationButton"
        Me.orientationButton.Size = New System.Drawing.Size(90, 24)
        Me.orientationButton.Text = "Switch view"
        '
        'publishButton
        '
        Me.publishButton.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.publishButton.Location = New System.Drawing.Point(707, 4)
        Me.publishButton.Name = "publishButton"
        Me.publishButton.Size = New System.Drawing.Size(85, 24)
        Me.publishButton.Text = "Publish..."
        '
        'viewSplitContainer
        '
        Me.viewSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.viewSplitContainer.Location = New System.Drawing.Point(0, 32)
        Me.viewSplitContainer.Size = New System.Drawing.Size(800, 568)
        Me.viewSplitContainer.Name = "viewSplitContainer"
        Me.viewSplitContainer.Panel1.Controls.Add(Me.entriesListBox)
        Me.viewSplitContainer.Panel2.Controls.Add(Me.entryTextBox)
        '
        'entriesListBox
        '
        Me.entriesListBox.DisplayMember = "Title"
        Me.entriesListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.entriesListBox.Name = "entriesListBox"
        '
        'entryTextBox
        '
        Me.entryTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.entryTextBox.Multiline = True
        Me.entryTextBox.Name = "entryTextBox"
        Me.entryTextBox.ReadOnly = True
        Me.entryTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        '
        'MainForm
        '
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.viewSplitContainer)
        Me.Controls.Add(Me.addressPanel)
        Me.Name = "MainForm"
        Me.Text = "MyReader"
        Me.addressPanel.ResumeLayout(False)
        Me.addressPanel.PerformLayout()
        Me.viewSplitContainer.Panel1.ResumeLayout(False)
        Me.viewSplitContainer.Panel2.ResumeLayout(False)
        Me.viewSplitContainer.Panel2.PerformLayout()
        Me.viewSplitContainer.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents addressPanel As System.Windows.Forms.Panel
    Friend WithEvents addressTextBox As System.Windows.Forms.TextBox
    Friend WithEvents readButton As System.Windows.Forms.Button
    Friend WithEvents orientationButton As System.Windows.Forms.Button
    Friend WithEvents publishButton As System.Windows.Forms.Button
    Friend WithEvents viewSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents entriesListBox As System.Windows.Forms.ListBox
    Friend WithEvents entryTextBox As System.Windows.Forms.TextBox

End Class
