<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Options_form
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Options_form))
        Me.autoshowgrid = New System.Windows.Forms.CheckBox
        Me.autoshowhtml = New System.Windows.Forms.CheckBox
        Me.getwavfolder1 = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.browse1 = New System.Windows.Forms.Button
        Me.browse2 = New System.Windows.Forms.Button
        Me.getwavfolder2 = New System.Windows.Forms.TextBox
        Me.browse3 = New System.Windows.Forms.Button
        Me.getwavfolder3 = New System.Windows.Forms.TextBox
        Me.savesettings = New System.Windows.Forms.Button
        Me.cancelsettings = New System.Windows.Forms.Button
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.brightgridcolors = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.subreportfile = New System.Windows.Forms.TextBox
        Me.customkeys1 = New System.Windows.Forms.TextBox
        Me.customkeys2 = New System.Windows.Forms.TextBox
        Me.customkeys3 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.savetofile = New System.Windows.Forms.Button
        Me.reloadfromfile = New System.Windows.Forms.Button
        Me.customtitle = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.alternate_sendkeys = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'autoshowgrid
        '
        Me.autoshowgrid.AutoSize = True
        Me.autoshowgrid.Location = New System.Drawing.Point(16, 14)
        Me.autoshowgrid.Margin = New System.Windows.Forms.Padding(4)
        Me.autoshowgrid.Name = "autoshowgrid"
        Me.autoshowgrid.Size = New System.Drawing.Size(125, 21)
        Me.autoshowgrid.TabIndex = 0
        Me.autoshowgrid.Text = "Auto Show Grid"
        Me.autoshowgrid.UseVisualStyleBackColor = True
        '
        'autoshowhtml
        '
        Me.autoshowhtml.AutoSize = True
        Me.autoshowhtml.Location = New System.Drawing.Point(148, 14)
        Me.autoshowhtml.Margin = New System.Windows.Forms.Padding(4)
        Me.autoshowhtml.Name = "autoshowhtml"
        Me.autoshowhtml.Size = New System.Drawing.Size(126, 21)
        Me.autoshowhtml.TabIndex = 1
        Me.autoshowhtml.Text = "Auto Show Html"
        Me.autoshowhtml.UseVisualStyleBackColor = True
        '
        'getwavfolder1
        '
        Me.getwavfolder1.Cursor = System.Windows.Forms.Cursors.Default
        Me.getwavfolder1.Location = New System.Drawing.Point(16, 63)
        Me.getwavfolder1.Margin = New System.Windows.Forms.Padding(4)
        Me.getwavfolder1.Name = "getwavfolder1"
        Me.getwavfolder1.ReadOnly = True
        Me.getwavfolder1.Size = New System.Drawing.Size(392, 22)
        Me.getwavfolder1.TabIndex = 2
        Me.getwavfolder1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 43)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(154, 17)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Get Wav Folder Values"
        '
        'browse1
        '
        Me.browse1.Location = New System.Drawing.Point(417, 63)
        Me.browse1.Margin = New System.Windows.Forms.Padding(4)
        Me.browse1.Name = "browse1"
        Me.browse1.Size = New System.Drawing.Size(72, 23)
        Me.browse1.TabIndex = 4
        Me.browse1.Text = "Browse"
        Me.browse1.UseVisualStyleBackColor = True
        '
        'browse2
        '
        Me.browse2.Location = New System.Drawing.Point(417, 95)
        Me.browse2.Margin = New System.Windows.Forms.Padding(4)
        Me.browse2.Name = "browse2"
        Me.browse2.Size = New System.Drawing.Size(72, 23)
        Me.browse2.TabIndex = 6
        Me.browse2.Text = "Browse"
        Me.browse2.UseVisualStyleBackColor = True
        '
        'getwavfolder2
        '
        Me.getwavfolder2.Location = New System.Drawing.Point(16, 95)
        Me.getwavfolder2.Margin = New System.Windows.Forms.Padding(4)
        Me.getwavfolder2.Name = "getwavfolder2"
        Me.getwavfolder2.ReadOnly = True
        Me.getwavfolder2.Size = New System.Drawing.Size(392, 22)
        Me.getwavfolder2.TabIndex = 5
        Me.getwavfolder2.TabStop = False
        '
        'browse3
        '
        Me.browse3.Location = New System.Drawing.Point(417, 127)
        Me.browse3.Margin = New System.Windows.Forms.Padding(4)
        Me.browse3.Name = "browse3"
        Me.browse3.Size = New System.Drawing.Size(72, 23)
        Me.browse3.TabIndex = 8
        Me.browse3.Text = "Browse"
        Me.browse3.UseVisualStyleBackColor = True
        '
        'getwavfolder3
        '
        Me.getwavfolder3.Location = New System.Drawing.Point(16, 127)
        Me.getwavfolder3.Margin = New System.Windows.Forms.Padding(4)
        Me.getwavfolder3.Name = "getwavfolder3"
        Me.getwavfolder3.ReadOnly = True
        Me.getwavfolder3.Size = New System.Drawing.Size(392, 22)
        Me.getwavfolder3.TabIndex = 7
        Me.getwavfolder3.TabStop = False
        '
        'savesettings
        '
        Me.savesettings.Location = New System.Drawing.Point(12, 378)
        Me.savesettings.Margin = New System.Windows.Forms.Padding(4)
        Me.savesettings.Name = "savesettings"
        Me.savesettings.Size = New System.Drawing.Size(120, 39)
        Me.savesettings.TabIndex = 14
        Me.savesettings.Text = "Save Settings"
        Me.savesettings.UseVisualStyleBackColor = True
        '
        'cancelsettings
        '
        Me.cancelsettings.Location = New System.Drawing.Point(140, 377)
        Me.cancelsettings.Margin = New System.Windows.Forms.Padding(4)
        Me.cancelsettings.Name = "cancelsettings"
        Me.cancelsettings.Size = New System.Drawing.Size(120, 39)
        Me.cancelsettings.TabIndex = 15
        Me.cancelsettings.Text = "Cancel Settings"
        Me.cancelsettings.UseVisualStyleBackColor = True
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(103, 159)
        Me.ComboBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(305, 24)
        Me.ComboBox1.TabIndex = 9
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 162)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 17)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Wav Editor"
        '
        'brightgridcolors
        '
        Me.brightgridcolors.AutoSize = True
        Me.brightgridcolors.Location = New System.Drawing.Point(292, 15)
        Me.brightgridcolors.Margin = New System.Windows.Forms.Padding(4)
        Me.brightgridcolors.Name = "brightgridcolors"
        Me.brightgridcolors.Size = New System.Drawing.Size(139, 21)
        Me.brightgridcolors.TabIndex = 2
        Me.brightgridcolors.Text = "Bright Grid Colors"
        Me.brightgridcolors.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 196)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(86, 17)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Custom Title"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 226)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(90, 17)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "Custom Keys"
        '
        'subreportfile
        '
        Me.subreportfile.Location = New System.Drawing.Point(103, 319)
        Me.subreportfile.Margin = New System.Windows.Forms.Padding(4)
        Me.subreportfile.Name = "subreportfile"
        Me.subreportfile.Size = New System.Drawing.Size(305, 22)
        Me.subreportfile.TabIndex = 10
        '
        'customkeys1
        '
        Me.customkeys1.Location = New System.Drawing.Point(101, 223)
        Me.customkeys1.Margin = New System.Windows.Forms.Padding(4)
        Me.customkeys1.Name = "customkeys1"
        Me.customkeys1.Size = New System.Drawing.Size(305, 22)
        Me.customkeys1.TabIndex = 11
        '
        'customkeys2
        '
        Me.customkeys2.Location = New System.Drawing.Point(103, 255)
        Me.customkeys2.Margin = New System.Windows.Forms.Padding(4)
        Me.customkeys2.Name = "customkeys2"
        Me.customkeys2.Size = New System.Drawing.Size(305, 22)
        Me.customkeys2.TabIndex = 12
        '
        'customkeys3
        '
        Me.customkeys3.Location = New System.Drawing.Point(103, 287)
        Me.customkeys3.Margin = New System.Windows.Forms.Padding(4)
        Me.customkeys3.Name = "customkeys3"
        Me.customkeys3.Size = New System.Drawing.Size(305, 22)
        Me.customkeys3.TabIndex = 13
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(85, 258)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(16, 17)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "2"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(85, 287)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(16, 17)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "3"
        '
        'savetofile
        '
        Me.savetofile.Location = New System.Drawing.Point(268, 377)
        Me.savetofile.Margin = New System.Windows.Forms.Padding(4)
        Me.savetofile.Name = "savetofile"
        Me.savetofile.Size = New System.Drawing.Size(99, 39)
        Me.savetofile.TabIndex = 23
        Me.savetofile.Text = "Save to File"
        Me.savetofile.UseVisualStyleBackColor = True
        '
        'reloadfromfile
        '
        Me.reloadfromfile.Location = New System.Drawing.Point(375, 377)
        Me.reloadfromfile.Margin = New System.Windows.Forms.Padding(4)
        Me.reloadfromfile.Name = "reloadfromfile"
        Me.reloadfromfile.Size = New System.Drawing.Size(104, 39)
        Me.reloadfromfile.TabIndex = 24
        Me.reloadfromfile.Text = "Reload File"
        Me.reloadfromfile.UseVisualStyleBackColor = True
        '
        'customtitle
        '
        Me.customtitle.Location = New System.Drawing.Point(101, 192)
        Me.customtitle.Margin = New System.Windows.Forms.Padding(4)
        Me.customtitle.Name = "customtitle"
        Me.customtitle.Size = New System.Drawing.Size(305, 22)
        Me.customtitle.TabIndex = 25
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 322)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(85, 17)
        Me.Label7.TabIndex = 26
        Me.Label7.Text = "Sub Rpt File"
        '
        'alternate_sendkeys
        '
        Me.alternate_sendkeys.AutoSize = True
        Me.alternate_sendkeys.Location = New System.Drawing.Point(16, 351)
        Me.alternate_sendkeys.Margin = New System.Windows.Forms.Padding(4)
        Me.alternate_sendkeys.Name = "alternate_sendkeys"
        Me.alternate_sendkeys.Size = New System.Drawing.Size(213, 21)
        Me.alternate_sendkeys.TabIndex = 27
        Me.alternate_sendkeys.Text = "Alternate Sendkeys from Grid"
        Me.alternate_sendkeys.UseVisualStyleBackColor = True
        '
        'Options_form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(505, 431)
        Me.Controls.Add(Me.alternate_sendkeys)
        Me.Controls.Add(Me.customtitle)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.reloadfromfile)
        Me.Controls.Add(Me.savetofile)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.customkeys3)
        Me.Controls.Add(Me.customkeys2)
        Me.Controls.Add(Me.customkeys1)
        Me.Controls.Add(Me.subreportfile)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.brightgridcolors)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.cancelsettings)
        Me.Controls.Add(Me.savesettings)
        Me.Controls.Add(Me.browse3)
        Me.Controls.Add(Me.getwavfolder3)
        Me.Controls.Add(Me.browse2)
        Me.Controls.Add(Me.getwavfolder2)
        Me.Controls.Add(Me.browse1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.getwavfolder1)
        Me.Controls.Add(Me.autoshowhtml)
        Me.Controls.Add(Me.autoshowgrid)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "Options_form"
        Me.Text = "Options"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents autoshowgrid As System.Windows.Forms.CheckBox
    Friend WithEvents autoshowhtml As System.Windows.Forms.CheckBox
    Friend WithEvents getwavfolder1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents browse1 As System.Windows.Forms.Button
    Friend WithEvents browse2 As System.Windows.Forms.Button
    Friend WithEvents getwavfolder2 As System.Windows.Forms.TextBox
    Friend WithEvents browse3 As System.Windows.Forms.Button
    Friend WithEvents getwavfolder3 As System.Windows.Forms.TextBox
    Friend WithEvents savesettings As System.Windows.Forms.Button
    Friend WithEvents cancelsettings As System.Windows.Forms.Button
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents brightgridcolors As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents subreportfile As System.Windows.Forms.TextBox
    Friend WithEvents customkeys1 As System.Windows.Forms.TextBox
    Friend WithEvents customkeys2 As System.Windows.Forms.TextBox
    Friend WithEvents customkeys3 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents savetofile As System.Windows.Forms.Button
    Friend WithEvents reloadfromfile As System.Windows.Forms.Button
    Friend WithEvents customtitle As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents alternate_sendkeys As System.Windows.Forms.CheckBox
End Class
