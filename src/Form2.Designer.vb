<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form2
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form2))
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Flaw = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GSec_L = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GFrac_L = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TSec_L = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TFrac_L = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.n_L = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Len_L = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Occ_L = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Value_L = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GSec_R = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GFrac_R = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TSec_R = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TFrac_R = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.n_R = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Len_R = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Occ_R = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Value_R = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Filename = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TLen = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.Menu_Show = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_next = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Previous = New System.Windows.Forms.ToolStripMenuItem()
        Me.SizingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveCurrentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestoreDefaultToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SubReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Flaw, Me.GSec_L, Me.GFrac_L, Me.TSec_L, Me.TFrac_L, Me.n_L, Me.Len_L, Me.Occ_L, Me.Value_L, Me.GSec_R, Me.GFrac_R, Me.TSec_R, Me.TFrac_R, Me.n_R, Me.Len_R, Me.Occ_R, Me.Value_R, Me.Filename, Me.TLen})
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.Location = New System.Drawing.Point(0, 26)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGridView1.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridView1.RowTemplate.Height = 24
        Me.DataGridView1.Size = New System.Drawing.Size(1333, 409)
        Me.DataGridView1.TabIndex = 0
        '
        'Flaw
        '
        Me.Flaw.HeaderText = "Flaw"
        Me.Flaw.Name = "Flaw"
        Me.Flaw.ReadOnly = True
        Me.Flaw.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Flaw.Width = 40
        '
        'GSec_L
        '
        Me.GSec_L.HeaderText = "GSec"
        Me.GSec_L.Name = "GSec_L"
        Me.GSec_L.ReadOnly = True
        Me.GSec_L.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.GSec_L.Width = 50
        '
        'GFrac_L
        '
        Me.GFrac_L.HeaderText = "frac"
        Me.GFrac_L.Name = "GFrac_L"
        Me.GFrac_L.ReadOnly = True
        Me.GFrac_L.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.GFrac_L.Width = 40
        '
        'TSec_L
        '
        Me.TSec_L.HeaderText = "TSec"
        Me.TSec_L.Name = "TSec_L"
        Me.TSec_L.ReadOnly = True
        Me.TSec_L.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.TSec_L.Width = 50
        '
        'TFrac_L
        '
        Me.TFrac_L.HeaderText = "frac"
        Me.TFrac_L.Name = "TFrac_L"
        Me.TFrac_L.ReadOnly = True
        Me.TFrac_L.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.TFrac_L.Width = 40
        '
        'n_L
        '
        Me.n_L.HeaderText = "n"
        Me.n_L.Name = "n_L"
        Me.n_L.ReadOnly = True
        Me.n_L.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.n_L.Width = 18
        '
        'Len_L
        '
        Me.Len_L.HeaderText = "Len"
        Me.Len_L.Name = "Len_L"
        Me.Len_L.ReadOnly = True
        Me.Len_L.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Len_L.Width = 65
        '
        'Occ_L
        '
        Me.Occ_L.HeaderText = "Occ"
        Me.Occ_L.Name = "Occ_L"
        Me.Occ_L.ReadOnly = True
        Me.Occ_L.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Occ_L.Width = 35
        '
        'Value_L
        '
        Me.Value_L.HeaderText = "Value"
        Me.Value_L.Name = "Value_L"
        Me.Value_L.ReadOnly = True
        Me.Value_L.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Value_L.Width = 50
        '
        'GSec_R
        '
        Me.GSec_R.HeaderText = "GSec"
        Me.GSec_R.Name = "GSec_R"
        Me.GSec_R.ReadOnly = True
        Me.GSec_R.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.GSec_R.Width = 50
        '
        'GFrac_R
        '
        Me.GFrac_R.HeaderText = "frac"
        Me.GFrac_R.Name = "GFrac_R"
        Me.GFrac_R.ReadOnly = True
        Me.GFrac_R.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.GFrac_R.Width = 40
        '
        'TSec_R
        '
        Me.TSec_R.HeaderText = "TSec"
        Me.TSec_R.Name = "TSec_R"
        Me.TSec_R.ReadOnly = True
        Me.TSec_R.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.TSec_R.Width = 50
        '
        'TFrac_R
        '
        Me.TFrac_R.HeaderText = "frac"
        Me.TFrac_R.Name = "TFrac_R"
        Me.TFrac_R.ReadOnly = True
        Me.TFrac_R.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.TFrac_R.Width = 40
        '
        'n_R
        '
        Me.n_R.HeaderText = "n"
        Me.n_R.Name = "n_R"
        Me.n_R.ReadOnly = True
        Me.n_R.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.n_R.Width = 18
        '
        'Len_R
        '
        Me.Len_R.HeaderText = "Len"
        Me.Len_R.Name = "Len_R"
        Me.Len_R.ReadOnly = True
        Me.Len_R.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Len_R.Width = 65
        '
        'Occ_R
        '
        Me.Occ_R.HeaderText = "Occ"
        Me.Occ_R.Name = "Occ_R"
        Me.Occ_R.ReadOnly = True
        Me.Occ_R.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Occ_R.Width = 35
        '
        'Value_R
        '
        Me.Value_R.HeaderText = "Value"
        Me.Value_R.Name = "Value_R"
        Me.Value_R.ReadOnly = True
        Me.Value_R.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Value_R.Width = 50
        '
        'Filename
        '
        Me.Filename.HeaderText = "Filename"
        Me.Filename.MinimumWidth = 20
        Me.Filename.Name = "Filename"
        Me.Filename.ReadOnly = True
        Me.Filename.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Filename.Width = 200
        '
        'TLen
        '
        Me.TLen.HeaderText = "TLen"
        Me.TLen.Name = "TLen"
        Me.TLen.ReadOnly = True
        Me.TLen.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.TLen.Width = 5
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Show, Me.Menu_next, Me.Menu_Previous, Me.SizingToolStripMenuItem, Me.SubReportToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(8, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(1333, 26)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'Menu_Show
        '
        Me.Menu_Show.Name = "Menu_Show"
        Me.Menu_Show.Size = New System.Drawing.Size(54, 22)
        Me.Menu_Show.Text = "&Show"
        '
        'Menu_next
        '
        Me.Menu_next.Name = "Menu_next"
        Me.Menu_next.Size = New System.Drawing.Size(51, 22)
        Me.Menu_next.Text = "&Next"
        '
        'Menu_Previous
        '
        Me.Menu_Previous.Name = "Menu_Previous"
        Me.Menu_Previous.Size = New System.Drawing.Size(74, 22)
        Me.Menu_Previous.Text = "&Previous"
        '
        'SizingToolStripMenuItem
        '
        Me.SizingToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveCurrentToolStripMenuItem, Me.RestoreDefaultToolStripMenuItem})
        Me.SizingToolStripMenuItem.Name = "SizingToolStripMenuItem"
        Me.SizingToolStripMenuItem.Size = New System.Drawing.Size(55, 22)
        Me.SizingToolStripMenuItem.Text = "Sizing"
        '
        'SaveCurrentToolStripMenuItem
        '
        Me.SaveCurrentToolStripMenuItem.Name = "SaveCurrentToolStripMenuItem"
        Me.SaveCurrentToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.SaveCurrentToolStripMenuItem.Text = "Save Current"
        '
        'RestoreDefaultToolStripMenuItem
        '
        Me.RestoreDefaultToolStripMenuItem.Name = "RestoreDefaultToolStripMenuItem"
        Me.RestoreDefaultToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.RestoreDefaultToolStripMenuItem.Text = "Restore Default"
        '
        'SubReportToolStripMenuItem
        '
        Me.SubReportToolStripMenuItem.Name = "SubReportToolStripMenuItem"
        Me.SubReportToolStripMenuItem.Size = New System.Drawing.Size(87, 22)
        Me.SubReportToolStripMenuItem.Text = "SubReport"
        '
        'Form2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(1333, 435)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "Form2"
        Me.Text = "DigiFlawFinder Grid"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents Menu_next As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Previous As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Show As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SizingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveCurrentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RestoreDefaultToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Flaw As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GSec_L As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GFrac_L As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TSec_L As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TFrac_L As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents n_L As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Len_L As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Occ_L As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Value_L As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GSec_R As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GFrac_R As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TSec_R As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TFrac_R As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents n_R As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Len_R As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Occ_R As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Value_R As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Filename As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TLen As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SubReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
