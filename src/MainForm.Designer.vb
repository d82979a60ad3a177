<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Call SetArchivalState()
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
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
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.PreferencesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PhotosetsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.SetsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ConfigurationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ActionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ArchiveCurrentSetToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ArchiveAllSetsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cbDeleteLocalPhoto = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.MaxThreads = New System.Windows.Forms.NumericUpDown
        Me.cbStatistics = New System.Windows.Forms.CheckBox
        Me.cbMedium = New System.Windows.Forms.CheckBox
        Me.cbLarge = New System.Windows.Forms.CheckBox
        Me.cbOriginal = New System.Windows.Forms.CheckBox
        Me.cbSmall = New System.Windows.Forms.CheckBox
        Me.cbComments = New System.Windows.Forms.CheckBox
        Me.cbDetails = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
        Me.ContextMenuStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.MaxThreads, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripSeparator2, Me.PreferencesToolStripMenuItem, Me.PhotosetsToolStripMenuItem, Me.ToolStripSeparator1})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(158, 82)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(157, 22)
        Me.ToolStripMenuItem1.Text = "Close Tab"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(154, 6)
        '
        'PreferencesToolStripMenuItem
        '
        Me.PreferencesToolStripMenuItem.Name = "PreferencesToolStripMenuItem"
        Me.PreferencesToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.PreferencesToolStripMenuItem.Text = "Preferences"
        '
        'PhotosetsToolStripMenuItem
        '
        Me.PhotosetsToolStripMenuItem.Name = "PhotosetsToolStripMenuItem"
        Me.PhotosetsToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.PhotosetsToolStripMenuItem.Text = "Photosets"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(154, 6)
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetsToolStripMenuItem, Me.ConfigurationToolStripMenuItem, Me.ActionsToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(553, 24)
        Me.MenuStrip1.TabIndex = 15
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'SetsToolStripMenuItem
        '
        Me.SetsToolStripMenuItem.Name = "SetsToolStripMenuItem"
        Me.SetsToolStripMenuItem.Size = New System.Drawing.Size(45, 20)
        Me.SetsToolStripMenuItem.Text = "Sets"
        '
        'ConfigurationToolStripMenuItem
        '
        Me.ConfigurationToolStripMenuItem.Name = "ConfigurationToolStripMenuItem"
        Me.ConfigurationToolStripMenuItem.Size = New System.Drawing.Size(88, 20)
        Me.ConfigurationToolStripMenuItem.Text = "Preferences"
        '
        'ActionsToolStripMenuItem
        '
        Me.ActionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ArchiveCurrentSetToolStripMenuItem1, Me.ArchiveAllSetsToolStripMenuItem1})
        Me.ActionsToolStripMenuItem.Name = "ActionsToolStripMenuItem"
        Me.ActionsToolStripMenuItem.Size = New System.Drawing.Size(61, 20)
        Me.ActionsToolStripMenuItem.Text = "Actions"
        '
        'ArchiveCurrentSetToolStripMenuItem1
        '
        Me.ArchiveCurrentSetToolStripMenuItem1.Name = "ArchiveCurrentSetToolStripMenuItem1"
        Me.ArchiveCurrentSetToolStripMenuItem1.Size = New System.Drawing.Size(201, 22)
        Me.ArchiveCurrentSetToolStripMenuItem1.Text = "Archive Current Set"
        '
        'ArchiveAllSetsToolStripMenuItem1
        '
        Me.ArchiveAllSetsToolStripMenuItem1.Name = "ArchiveAllSetsToolStripMenuItem1"
        Me.ArchiveAllSetsToolStripMenuItem1.Size = New System.Drawing.Size(201, 22)
        Me.ArchiveAllSetsToolStripMenuItem1.Text = "Archive All Sets"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem, Me.AboutToolStripMenuItem1})
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(53, 20)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'AboutToolStripMenuItem1
        '
        Me.AboutToolStripMenuItem1.Name = "AboutToolStripMenuItem1"
        Me.AboutToolStripMenuItem1.Size = New System.Drawing.Size(122, 22)
        Me.AboutToolStripMenuItem1.Text = "About"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripProgressBar1})
        Me.StatusStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 479)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(553, 22)
        Me.StatusStrip1.TabIndex = 16
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(200, 16)
        Me.ToolStripProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.DisplayIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.HotTrack = True
        Me.TabControl1.Location = New System.Drawing.Point(0, 24)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(0, 0, 0, 10)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(553, 455)
        Me.TabControl1.TabIndex = 14
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(545, 429)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Flickr Settings"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cbDeleteLocalPhoto)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.MaxThreads)
        Me.GroupBox2.Controls.Add(Me.cbStatistics)
        Me.GroupBox2.Controls.Add(Me.cbMedium)
        Me.GroupBox2.Controls.Add(Me.cbLarge)
        Me.GroupBox2.Controls.Add(Me.cbOriginal)
        Me.GroupBox2.Controls.Add(Me.cbSmall)
        Me.GroupBox2.Controls.Add(Me.cbComments)
        Me.GroupBox2.Controls.Add(Me.cbDetails)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Location = New System.Drawing.Point(3, 145)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(539, 193)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Archival Settings"
        '
        'cbDeleteLocalPhoto
        '
        Me.cbDeleteLocalPhoto.AutoSize = True
        Me.cbDeleteLocalPhoto.Enabled = False
        Me.cbDeleteLocalPhoto.Location = New System.Drawing.Point(287, 24)
        Me.cbDeleteLocalPhoto.Name = "cbDeleteLocalPhoto"
        Me.cbDeleteLocalPhoto.Size = New System.Drawing.Size(226, 17)
        Me.cbDeleteLocalPhoto.TabIndex = 11
        Me.cbDeleteLocalPhoto.Text = "Delete local photo if deleted from Flickr set"
        Me.cbDeleteLocalPhoto.UseVisualStyleBackColor = True
        Me.cbDeleteLocalPhoto.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(284, 71)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(93, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Maximum Threads"
        '
        'MaxThreads
        '
        Me.MaxThreads.Location = New System.Drawing.Point(382, 69)
        Me.MaxThreads.Name = "MaxThreads"
        Me.MaxThreads.Size = New System.Drawing.Size(69, 20)
        Me.MaxThreads.TabIndex = 9
        Me.MaxThreads.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'cbStatistics
        '
        Me.cbStatistics.AutoSize = True
        Me.cbStatistics.Enabled = False
        Me.cbStatistics.Location = New System.Drawing.Point(23, 162)
        Me.cbStatistics.Name = "cbStatistics"
        Me.cbStatistics.Size = New System.Drawing.Size(138, 17)
        Me.cbStatistics.TabIndex = 8
        Me.cbStatistics.Text = "Archive Photo Statistics"
        Me.cbStatistics.UseVisualStyleBackColor = True
        '
        'cbMedium
        '
        Me.cbMedium.AutoSize = True
        Me.cbMedium.Location = New System.Drawing.Point(24, 47)
        Me.cbMedium.Name = "cbMedium"
        Me.cbMedium.Size = New System.Drawing.Size(156, 17)
        Me.cbMedium.TabIndex = 7
        Me.cbMedium.Text = "Archive Medium Photo Size"
        Me.cbMedium.UseVisualStyleBackColor = True
        '
        'cbLarge
        '
        Me.cbLarge.AutoSize = True
        Me.cbLarge.Location = New System.Drawing.Point(24, 70)
        Me.cbLarge.Name = "cbLarge"
        Me.cbLarge.Size = New System.Drawing.Size(146, 17)
        Me.cbLarge.TabIndex = 6
        Me.cbLarge.Text = "Archive Large Photo Size"
        Me.cbLarge.UseVisualStyleBackColor = True
        '
        'cbOriginal
        '
        Me.cbOriginal.AutoSize = True
        Me.cbOriginal.Location = New System.Drawing.Point(24, 93)
        Me.cbOriginal.Name = "cbOriginal"
        Me.cbOriginal.Size = New System.Drawing.Size(154, 17)
        Me.cbOriginal.TabIndex = 5
        Me.cbOriginal.Text = "Archive Original Photo Size"
        Me.cbOriginal.UseVisualStyleBackColor = True
        '
        'cbSmall
        '
        Me.cbSmall.AutoSize = True
        Me.cbSmall.Location = New System.Drawing.Point(24, 24)
        Me.cbSmall.Name = "cbSmall"
        Me.cbSmall.Size = New System.Drawing.Size(144, 17)
        Me.cbSmall.TabIndex = 4
        Me.cbSmall.Text = "Archive Small Photo Size"
        Me.cbSmall.UseVisualStyleBackColor = True
        '
        'cbComments
        '
        Me.cbComments.AutoSize = True
        Me.cbComments.Enabled = False
        Me.cbComments.Location = New System.Drawing.Point(24, 139)
        Me.cbComments.Name = "cbComments"
        Me.cbComments.Size = New System.Drawing.Size(145, 17)
        Me.cbComments.TabIndex = 3
        Me.cbComments.Text = "Archive Photo Comments"
        Me.cbComments.UseVisualStyleBackColor = True
        '
        'cbDetails
        '
        Me.cbDetails.AutoSize = True
        Me.cbDetails.Location = New System.Drawing.Point(24, 116)
        Me.cbDetails.Name = "cbDetails"
        Me.cbDetails.Size = New System.Drawing.Size(154, 17)
        Me.cbDetails.TabIndex = 2
        Me.cbDetails.Text = "Archive Photo Descriptions"
        Me.cbDetails.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBox2)
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(539, 142)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Flickr User Settings"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(110, 74)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(193, 20)
        Me.TextBox2.TabIndex = 4
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Checked = True
        Me.RadioButton2.Location = New System.Drawing.Point(110, 51)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(93, 17)
        Me.RadioButton2.TabIndex = 8
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "By User Name"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Enabled = False
        Me.RadioButton1.Location = New System.Drawing.Point(110, 28)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(65, 17)
        Me.RadioButton1.TabIndex = 7
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "By Email"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(110, 100)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(67, 22)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "Verify"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Find Flickr User:"
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(553, 501)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "MainForm"
        Me.Text = "FlickrCrawler"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.MaxThreads, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Public WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Public WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Public WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Public WithEvents PreferencesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Public WithEvents SetsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents TabControl1 As System.Windows.Forms.TabControl
    Public WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Public WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ConfigurationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ActionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ArchiveCurrentSetToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ArchiveAllSetsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents cbStatistics As System.Windows.Forms.CheckBox
    Friend WithEvents cbMedium As System.Windows.Forms.CheckBox
    Friend WithEvents cbLarge As System.Windows.Forms.CheckBox
    Friend WithEvents cbOriginal As System.Windows.Forms.CheckBox
    Friend WithEvents cbSmall As System.Windows.Forms.CheckBox
    Friend WithEvents cbComments As System.Windows.Forms.CheckBox
    Friend WithEvents cbDetails As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PhotosetsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents MaxThreads As System.Windows.Forms.NumericUpDown
    Friend WithEvents cbDeleteLocalPhoto As System.Windows.Forms.CheckBox

End Class
