<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.findflaws = New System.Windows.Forms.Button()
        Me.clr = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ListBox2 = New System.Windows.Forms.ListBox()
        Me.get_folder = New System.Windows.Forms.Button()
        Me.get_wavs = New System.Windows.Forms.Button()
        Me.clr_sel = New System.Windows.Forms.Button()
        Me.listbox_cnt = New System.Windows.Forms.Label()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.cancel = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenGridToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenHtmlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowGridToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DocumentationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutDigiFlawFinderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'findflaws
        '
        Me.findflaws.Location = New System.Drawing.Point(628, 46)
        Me.findflaws.Margin = New System.Windows.Forms.Padding(4)
        Me.findflaws.Name = "findflaws"
        Me.findflaws.Size = New System.Drawing.Size(111, 28)
        Me.findflaws.TabIndex = 6
        Me.findflaws.Text = "Find Flaws"
        Me.findflaws.UseVisualStyleBackColor = True
        '
        'clr
        '
        Me.clr.Location = New System.Drawing.Point(8, 14)
        Me.clr.Margin = New System.Windows.Forms.Padding(4)
        Me.clr.Name = "clr"
        Me.clr.Size = New System.Drawing.Size(120, 28)
        Me.clr.TabIndex = 2
        Me.clr.Text = "Clear All"
        Me.clr.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(24, 124)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(715, 22)
        Me.ProgressBar1.TabIndex = 3
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ListBox2)
        Me.GroupBox1.Controls.Add(Me.get_folder)
        Me.GroupBox1.Controls.Add(Me.get_wavs)
        Me.GroupBox1.Controls.Add(Me.clr_sel)
        Me.GroupBox1.Controls.Add(Me.clr)
        Me.GroupBox1.Location = New System.Drawing.Point(24, 32)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(596, 85)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        '
        'ListBox2
        '
        Me.ListBox2.FormattingEnabled = True
        Me.ListBox2.ItemHeight = 16
        Me.ListBox2.Location = New System.Drawing.Point(271, 20)
        Me.ListBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.Size = New System.Drawing.Size(316, 52)
        Me.ListBox2.TabIndex = 6
        '
        'get_folder
        '
        Me.get_folder.Location = New System.Drawing.Point(136, 49)
        Me.get_folder.Margin = New System.Windows.Forms.Padding(4)
        Me.get_folder.Name = "get_folder"
        Me.get_folder.Size = New System.Drawing.Size(120, 28)
        Me.get_folder.TabIndex = 5
        Me.get_folder.Text = "Get Folder"
        Me.get_folder.UseVisualStyleBackColor = True
        '
        'get_wavs
        '
        Me.get_wavs.Location = New System.Drawing.Point(136, 14)
        Me.get_wavs.Margin = New System.Windows.Forms.Padding(4)
        Me.get_wavs.Name = "get_wavs"
        Me.get_wavs.Size = New System.Drawing.Size(120, 28)
        Me.get_wavs.TabIndex = 4
        Me.get_wavs.Text = "Get Wavs"
        Me.get_wavs.UseVisualStyleBackColor = True
        '
        'clr_sel
        '
        Me.clr_sel.Location = New System.Drawing.Point(8, 49)
        Me.clr_sel.Margin = New System.Windows.Forms.Padding(4)
        Me.clr_sel.Name = "clr_sel"
        Me.clr_sel.Size = New System.Drawing.Size(120, 28)
        Me.clr_sel.TabIndex = 3
        Me.clr_sel.Text = "Clear Selected"
        Me.clr_sel.UseVisualStyleBackColor = True
        '
        'listbox_cnt
        '
        Me.listbox_cnt.AutoSize = True
        Me.listbox_cnt.Location = New System.Drawing.Point(28, 318)
        Me.listbox_cnt.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.listbox_cnt.Name = "listbox_cnt"
        Me.listbox_cnt.Size = New System.Drawing.Size(0, 17)
        Me.listbox_cnt.TabIndex = 7
        '
        'ListBox1
        '
        Me.ListBox1.AllowDrop = True
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 16
        Me.ListBox1.Location = New System.Drawing.Point(24, 149)
        Me.ListBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBox1.Size = New System.Drawing.Size(713, 164)
        Me.ListBox1.TabIndex = 11
        '
        'cancel
        '
        Me.cancel.Enabled = False
        Me.cancel.Location = New System.Drawing.Point(628, 80)
        Me.cancel.Margin = New System.Windows.Forms.Padding(4)
        Me.cancel.Name = "cancel"
        Me.cancel.Size = New System.Drawing.Size(111, 31)
        Me.cancel.TabIndex = 8
        Me.cancel.Text = "Cancel Find"
        Me.cancel.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ShowGridToolStripMenuItem, Me.OptionsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(8, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(761, 26)
        Me.MenuStrip1.TabIndex = 8
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenGridToolStripMenuItem, Me.OpenHtmlToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(40, 22)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'OpenGridToolStripMenuItem
        '
        Me.OpenGridToolStripMenuItem.Name = "OpenGridToolStripMenuItem"
        Me.OpenGridToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.OpenGridToolStripMenuItem.Text = "Open &Grid"
        '
        'OpenHtmlToolStripMenuItem
        '
        Me.OpenHtmlToolStripMenuItem.Name = "OpenHtmlToolStripMenuItem"
        Me.OpenHtmlToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.OpenHtmlToolStripMenuItem.Text = "Open &Html"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'ShowGridToolStripMenuItem
        '
        Me.ShowGridToolStripMenuItem.Name = "ShowGridToolStripMenuItem"
        Me.ShowGridToolStripMenuItem.Size = New System.Drawing.Size(84, 22)
        Me.ShowGridToolStripMenuItem.Text = "&Show Grid"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(69, 22)
        Me.OptionsToolStripMenuItem.Text = "&Options"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DocumentationToolStripMenuItem, Me.AboutDigiFlawFinderToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(48, 22)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'DocumentationToolStripMenuItem
        '
        Me.DocumentationToolStripMenuItem.Name = "DocumentationToolStripMenuItem"
        Me.DocumentationToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.DocumentationToolStripMenuItem.Text = "&Documentation"
        '
        'AboutDigiFlawFinderToolStripMenuItem
        '
        Me.AboutDigiFlawFinderToolStripMenuItem.Name = "AboutDigiFlawFinderToolStripMenuItem"
        Me.AboutDigiFlawFinderToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.AboutDigiFlawFinderToolStripMenuItem.Text = "&About DigiFlawFinder"
        '
        'Timer1
        '
        Me.Timer1.Interval = 1
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(761, 337)
        Me.Controls.Add(Me.listbox_cnt)
        Me.Controls.Add(Me.cancel)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.findflaws)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "Form1"
        Me.Text = "DigiFlawFinder"
        Me.GroupBox1.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents findflaws As System.Windows.Forms.Button
    Friend WithEvents clr As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents clr_sel As System.Windows.Forms.Button
    Friend WithEvents get_wavs As System.Windows.Forms.Button
    Friend WithEvents get_folder As System.Windows.Forms.Button
    Friend WithEvents listbox_cnt As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents cancel As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DocumentationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutDigiFlawFinderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenGridToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenHtmlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowGridToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

End Class
