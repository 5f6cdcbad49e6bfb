' Lets the user edit program settings through checkboxes, folder fields, a wave-editor choice and
' text boxes, moving values between the form's controls and My.Settings. On load, load_settings
' copies My.Settings into the controls. Saving runs save_settings, which copies the controls back,
' persists them and refreshes Form1's list. The settings can also be exported to, or re-imported
' from, a key=value text file under the user's Documents folder. The import writes into
' My.Settings before the controls are refreshed, so My.Settings is the shared state that every
' path passes through.
Imports System.IO

Public Class Options_form

    ''' <summary>
    ''' Each browse button fills only its own folder text box, and nothing reaches My.Settings until
    ''' save_settings runs.
    ''' </summary>
    Private Sub browse1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles browse1.Click
        Dim FBD As New FolderBrowserDialog()
        FBD.RootFolder = Environment.SpecialFolder.Desktop
        If FBD.ShowDialog = DialogResult.OK Then
            getwavfolder1.Text = FBD.SelectedPath
        End If
    End Sub

    Private Sub browse2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles browse2.Click
        Dim FBD As New FolderBrowserDialog()
        FBD.RootFolder = Environment.SpecialFolder.Desktop
        If FBD.ShowDialog = DialogResult.OK Then
            getwavfolder2.Text = FBD.SelectedPath
        End If
    End Sub

    Private Sub browse3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles browse3.Click
        Dim FBD As New FolderBrowserDialog()
        FBD.RootFolder = Environment.SpecialFolder.Desktop
        If FBD.ShowDialog = DialogResult.OK Then
            getwavfolder3.Text = FBD.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' Closing drops control edits that were not saved, because only save_settings copies them into
    ''' My.Settings.
    ''' </summary>
    Private Sub cancelsettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelsettings.Click
        Me.Close()
    End Sub

    Private Sub savesettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles savesettings.Click
        save_settings()
    End Sub

    Private Sub OptionsForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        load_settings()
    End Sub

    Private Sub savetofile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles savetofile.Click

        ' Saving first makes the exported file reflect what the form currently shows rather than
        ' older stored values.
        save_settings()
        make_directory("settings")

        Dim myFile As StreamWriter
        Dim path As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\DigiFlawFinder\settings\" & "DigiFlawFinder.ini"

        ' File.CreateText replaces any existing file at this path, so each export rewrites every
        ' key listed below.
        myFile = File.CreateText(path)

        ' Checkbox settings are written through Format with a numeric pattern so that the import
        ' can read them back with Val.
        myFile.WriteLine("alternate_sendkeys=" & Format(My.Settings.alternate_sendkeys, "0"))

        myFile.WriteLine("autoshowgrid=" & Format(My.Settings.autoshowgrid, "0"))

        myFile.WriteLine("autoshowhtml=" & Format(My.Settings.autoshowhtml, "0"))

        myFile.WriteLine("gridcolorsbright=" & Format(My.Settings.gridcolorsbright, "0"))

        myFile.WriteLine("getwavfolder1=" & My.Settings.getwavfolder1)

        myFile.WriteLine("getwavfolder2=" & My.Settings.getwavfolder2)

        myFile.WriteLine("getwavfolder3=" & My.Settings.getwavfolder3)

        myFile.WriteLine("waveditor=" & My.Settings.waveditor)

        myFile.WriteLine("customtitle=" & My.Settings.customtitle)

        myFile.WriteLine("customkeys1=" & My.Settings.customkeys1)

        myFile.WriteLine("customkeys2=" & My.Settings.customkeys2)

        myFile.WriteLine("customkeys3=" & My.Settings.customkeys3)

        myFile.WriteLine("gridsizing=" & My.Settings.gridsizing)

        myFile.WriteLine("subreportfile=" & My.Settings.subreportfile)

        myFile.Close()

    End Sub

    Private Sub reloadfromfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles reloadfromfile.Click

        Dim path As String
        path = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\DigiFlawFinder\settings\" & "DigiFlawFinder.ini"

        ' A missing file ends the import before any setting is changed.
        If My.Computer.FileSystem.FileExists(path) = False Then
            MsgBox("could not find file to load: " & path)
            Exit Sub
        End If
        Dim i As Integer
        Dim hhnewline As String
        Dim mymidstring As String
        Dim myfilevalue As String

        Try
            Dim myreadfile As StreamReader
            myreadfile = New StreamReader(path)
            Do While myreadfile.EndOfStream() = False
                hhnewline = myreadfile.ReadLine()
                ' The line is split at its first '=' only. For "waveditor=cooledit", InStr gives
                ' 10, the key is Mid(1, 9) = "waveditor", and the value is Mid(11, 18 - 10) =
                ' "cooledit". A value that itself contains '=' is kept whole.
                i = InStr(hhnewline, "=")
                If i > 0 Then
                    mymidstring = Mid(hhnewline, 1, i - 1)
                    myfilevalue = Mid(hhnewline, i + 1, Len(hhnewline) - i)
                    ' Unknown keys are ignored, and lines with no '=' never get here, so a partial
                    ' file changes only the keys it contains.
                    Select Case mymidstring
                        Case "alternate_sendkeys"
                            ' Val turns the written number back into the setting's value, and text
                            ' that does not begin with a number gives 0.
                            My.Settings.alternate_sendkeys = Val(myfilevalue)
                        Case "autoshowgrid"
                            My.Settings.autoshowgrid = Val(myfilevalue)
                        Case "autoshowhtml"
                            My.Settings.autoshowhtml = Val(myfilevalue)
                        Case "gridcolorsbright"
                            My.Settings.gridcolorsbright = Val(myfilevalue)
                        Case "getwavfolder1"
                            My.Settings.getwavfolder1 = myfilevalue
                        Case "getwavfolder2"
                            My.Settings.getwavfolder2 = myfilevalue
                        Case "getwavfolder3"
                            My.Settings.getwavfolder3 = myfilevalue
                        Case "waveditor"
                            My.Settings.waveditor = myfilevalue
                        Case "customtitle"
                            My.Settings.customtitle = myfilevalue
                        Case "customkeys1"
                            My.Settings.customkeys1 = myfilevalue
                        Case "customkeys2"
                            My.Settings.customkeys2 = myfilevalue
                        Case "customkeys3"
                            My.Settings.customkeys3 = myfilevalue
                        Case "gridsizing"
                            My.Settings.gridsizing = myfilevalue
                        Case "subreportfile"
                            My.Settings.subreportfile = myfilevalue
                    End Select
                End If
            Loop
            myreadfile.Close()
            ' The controls are refreshed from the imported values before saving, and Form1's list
            ' is rebuilt last so that it sees them.
            load_settings()
            My.Settings.Save()
            Form1.initial_listbox2()

        Catch exp As Exception
            ' Any failure while reading or applying shows one message with the path. Keys already
            ' applied stay changed in My.Settings but are not saved here.
            MsgBox("error on file: " & path)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the form's controls into My.Settings, persists them, then rebuilds Form1's list. Both
    ''' the save button and the export path call it.
    ''' </summary>
    Public Sub save_settings()

        My.Settings.alternate_sendkeys = alternate_sendkeys.Checked
        My.Settings.autoshowgrid = autoshowgrid.Checked
        My.Settings.autoshowhtml = autoshowhtml.Checked

        My.Settings.gridcolorsbright = brightgridcolors.Checked

        My.Settings.getwavfolder1 = getwavfolder1.Text
        My.Settings.getwavfolder2 = getwavfolder2.Text
        My.Settings.getwavfolder3 = getwavfolder3.Text
        ' The text of the selected combo item becomes the waveditor value, which load_settings
        ' later matches back to an item.
        My.Settings.waveditor = ComboBox1.Items(ComboBox1.SelectedIndex).ToString
        My.Settings.customtitle = customtitle.Text
        My.Settings.customkeys1 = customkeys1.Text
        My.Settings.customkeys2 = customkeys2.Text
        My.Settings.customkeys3 = customkeys3.Text
        My.Settings.subreportfile = subreportfile.Text
        My.Settings.Save()

        Form1.initial_listbox2()

    End Sub

    Public Sub load_settings()

        alternate_sendkeys.Checked = My.Settings.alternate_sendkeys
        autoshowgrid.Checked = My.Settings.autoshowgrid
        autoshowhtml.Checked = My.Settings.autoshowhtml
        brightgridcolors.Checked = My.Settings.gridcolorsbright

        getwavfolder1.Text = My.Settings.getwavfolder1
        getwavfolder2.Text = My.Settings.getwavfolder2
        getwavfolder3.Text = My.Settings.getwavfolder3
        ' The item list is rebuilt on every load, so repeated loads do not add duplicate entries.
        ComboBox1.Items.Clear()
        ComboBox1.Items.Add("")
        ComboBox1.Items.Add("cooledit")
        ComboBox1.Items.Add("custom")

        Dim i As Integer = 0

        ' The blank entry is the default. The loop then selects the last item whose text equals
        ' the stored name, so "custom" selects index 2, and an unlisted name leaves the blank
        ' entry selected.
        ComboBox1.SelectedIndex = 0
        While i <= ComboBox1.Items.Count - 1
            If (ComboBox1.Items(i).ToString = My.Settings.waveditor) Then
                ComboBox1.SelectedIndex = i
            End If
            i += 1
        End While
        customtitle.Text = My.Settings.customtitle
        customkeys1.Text = My.Settings.customkeys1
        customkeys2.Text = My.Settings.customkeys2
        customkeys3.Text = My.Settings.customkeys3
        subreportfile.Text = My.Settings.subreportfile

    End Sub
End Class
