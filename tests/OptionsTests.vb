''' <summary>
''' Runs the options form end to end on the UI thread. Settings fill the form, and edits go back
''' into settings and the main form's folder list on save. Savetofile writes the settings as
''' key=value lines to the ini, and reloadfromfile reads them back. The steps must stay in this
''' order, because each one checks the state the previous step left in settings, the form and the
''' file.
''' </summary>
Public Class OptionsTests

    <Fact>
    Public Sub options_load_save_and_go_through_the_settings_file()
        ' Savetofile writes this ini path and reloadfromfile reads it, so the whole round trip
        ' runs through this one file.
        Dim ini As String = IO.Path.Combine(dff_folder("settings"), "DigiFlawFinder.ini")
        on_ui(Sub()
                  settings().getwavfolder1 = "/music/one"
                  settings().waveditor = "cooledit"
                  ' -1 is the value that shows as a checked box, as the assertion on
                  ' brightgridcolors confirms.
                  settings().gridcolorsbright = -1
                  settings().gridsizing = "00400,01300"
                  ' Showing the form fills its controls from the current settings.
                  forms().Options_form.Show()
                  Assert.Equal("/music/one", forms().Options_form.getwavfolder1.Text)
                  Assert.Equal("cooledit", forms().Options_form.ComboBox1.Text)
                  Assert.True(forms().Options_form.brightgridcolors.Checked)

                  forms().Options_form.getwavfolder2.Text = "/music/two"
                  forms().Options_form.autoshowgrid.Checked = True
                  forms().Options_form.customkeys1.Text = "a=b"
                  ' Saving copies the controls into settings but leaves the file alone; a checked
                  ' box comes back as -1.
                  forms().Options_form.savesettings.PerformClick()
                  Assert.Equal({"/music/two", -1, "a=b"}, {settings().getwavfolder2, settings().autoshowgrid, settings().customkeys1})
                  ' The folder list holds the two non-empty folders in order, and the empty third
                  ' folder adds no entry.
                  Assert.Equal({"/music/one", "/music/two"}, forms().Form1.ListBox2.Items.Cast(Of String)())

                  forms().Options_form.savetofile.PerformClick()
                  ' There is one line per setting in this fixed order, and an empty value is
                  ' written as key=; the value a=b stays whole after the first equals sign.
                  Assert.Equal({"alternate_sendkeys=0", "autoshowgrid=-1", "autoshowhtml=0", "gridcolorsbright=-1", "getwavfolder1=/music/one",
                                "getwavfolder2=/music/two", "getwavfolder3=", "waveditor=cooledit", "customtitle=", "customkeys1=a=b",
                                "customkeys2=", "customkeys3=", "gridsizing=00400,01300", "subreportfile="}, IO.File.ReadAllLines(ini))

                  ' reloading brings the file's values back, on screen and in the folder list
                  settings().Reset()
                  ' Reset clears settings first, so these values can only come from the file.
                  forms().Options_form.reloadfromfile.PerformClick()
                  Assert.Equal({"/music/two", -1, "a=b", "00400,01300"}, {settings().getwavfolder2, settings().autoshowgrid, settings().customkeys1, settings().gridsizing})
                  Assert.Equal("/music/two", forms().Options_form.getwavfolder2.Text)
                  Assert.Equal({"/music/one", "/music/two"}, forms().Form1.ListBox2.Items.Cast(Of String)())

                  IO.File.Delete(ini)
                  forms().Options_form.reloadfromfile.PerformClick()
                  ' With the file gone, the reload records exactly one message naming the missing
                  ' file instead of throwing.
                  Assert.Matches("^could not find file to load: .*DigiFlawFinder.ini$", messages.Single())
              End Sub)
    End Sub

End Class
