''' <summary>
''' Exercises the main window (Form1): the file list built from dropped paths, the clear buttons,
''' resizing, the Help menu, and command-line runs that analyse paths, log results, copy reports and
''' run a .bat. Most tests drive Form1 inside on_ui. The command-line tests set arguments with
''' set_args and then pump messages, so the program's own timers carry out the run. The spawn test
''' starts a separate process and waits for the log written by the copy it hands off to.
''' </summary>
Public Class MainWindowTests

    <Fact>
    Public Sub start_lists_the_saved_get_wav_folders()
        on_ui(Sub()
                  ' Folder 2 is left empty; the list shows only the saved folders that are set, in
                  ' order.
                  settings().getwavfolder1 = "/music/one"
                  settings().getwavfolder3 = "/music/three"
                  forms().Form1.Show()
                  Assert.Equal("DigiFlawFinder", forms().Form1.Text)
                  Assert.Equal("0 wavs", forms().Form1.listbox_cnt.Text)
                  Assert.Equal({"/music/one", "/music/three"}, forms().Form1.ListBox2.Items.Cast(Of String)())
                  Assert.Equal(0, forms().Form1.ListBox2.SelectedIndex)
              End Sub)
    End Sub

    <Fact>
    Public Sub dropped_folders_and_files_are_added_sorted_without_duplicates()
        Dim folder As String = scratch("drop")
        Dim loose As String = make_wav(scratch("loose"), "x.wav", tone(10))
        IO.Directory.CreateDirectory(IO.Path.Combine(folder, "b", "c"))
        make_wav(folder, "t2.wav", tone(10))
        make_wav(folder, "t1.wav", tone(10))
        make_wav(IO.Path.Combine(folder, "b"), "t3.wav", tone(10))
        ' Files two folder levels down are not picked up, and neither is the .txt below.
        make_wav(IO.Path.Combine(folder, "b", "c"), "too_deep.wav", tone(10))
        IO.File.WriteAllText(IO.Path.Combine(folder, "notes.txt"), "")
        on_ui(Sub()
                  forms().Form1.Show()
                  drop(folder)
                  ' Sorting is by full path, so b/t3.wav, one level down, comes before t1.wav.
                  Assert.Equal({IO.Path.Combine(folder, "b", "t3.wav"), IO.Path.Combine(folder, "t1.wav"), IO.Path.Combine(folder, "t2.wav")},
                               forms().Form1.ListBox1.Items.Cast(Of String)())
                  Assert.Equal("3 wavs", forms().Form1.listbox_cnt.Text)
                  Assert.Equal("DigiFlawFinder: drop (d)", forms().Form1.Text)

                  ' the folder again with a loose file: no duplicates, and a file title from the first row
                  drop(folder, loose)
                  ' The folder's three files are not added again, so only the loose file is new.
                  Assert.Equal("4 wavs", forms().Form1.listbox_cnt.Text)
                  ' A file title is the last three parts of the first row's path, followed by (f).
                  Assert.Equal("DigiFlawFinder: drop/b/t3.wav (f)", forms().Form1.Text)
              End Sub)
    End Sub

    <Fact>
    Public Sub clear_selected_and_clear_all()
        on_ui(Sub()
                  choose("a (d)", "/w/a/1.wav", "/w/a/2.wav", "/w/a/3.wav")
                  forms().Form1.ListBox1.SetSelected(0, True)
                  forms().Form1.ListBox1.SetSelected(2, True)
                  ' Rows 0 and 2 are selected, so only 2.wav is left.
                  forms().Form1.clr_sel.PerformClick()
                  Assert.Equal({"/w/a/2.wav"}, forms().Form1.ListBox1.Items.Cast(Of String)())
                  Assert.Equal("1 wavs", forms().Form1.listbox_cnt.Text)
                  Assert.Equal("DigiFlawFinder: w/a/2.wav (f)", forms().Form1.Text)

                  forms().Form1.clr.PerformClick()
                  Assert.Equal(0, forms().Form1.ListBox1.Items.Count)
                  Assert.Equal("0 wavs", forms().Form1.listbox_cnt.Text)
                  Assert.Equal("DigiFlawFinder", forms().Form1.Text)
              End Sub)
    End Sub

    <Fact>
    Public Sub resizing_the_window_resizes_the_file_list()
        on_ui(Sub()
                  Dim list_width, list_height As Integer
                  forms().Form1.Show()
                  list_width = forms().Form1.ListBox1.Width
                  list_height = forms().Form1.ListBox1.Height
                  forms().Form1.Size = New Size(forms().Form1.Width + 100, forms().Form1.Height + 50)
                  ' The list's width follows the window's width exactly.
                  Assert.Equal(list_width + 100, forms().Form1.ListBox1.Width)
                  ' the list box keeps its height to whole rows
                  Assert.InRange(forms().Form1.ListBox1.Height, list_height + 50 - forms().Form1.ListBox1.ItemHeight, list_height + 50)
              End Sub)
    End Sub

    <Fact>
    Public Sub help_opens_about_and_documentation()
        on_ui(Sub()
                  forms().Form1.Show()
                  forms().Form1.AboutDigiFlawFinderToolStripMenuItem.PerformClick()
                  Assert.True(forms().AboutBox1.Visible)
                  Assert.Equal("Version " & WindowsApplication1.My.MyProject.Application.Info.Version.ToString, forms().AboutBox1.LabelVersion.Text)
                  forms().AboutBox1.OKButton.PerformClick()
                  Assert.False(forms().AboutBox1.Visible)

                  ' no default browser here, so the page is named in a message
                  forms().Form1.DocumentationToolStripMenuItem.PerformClick()
                  Assert.Matches("^cannot find file: .*DigiFlawFinder.html - try online$", messages.Single())
              End Sub)
        ' The help page is copied beside the program under Resources.
        Assert.True(IO.File.Exists(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Form1).Assembly.Location), "Resources", "DigiFlawFinder.html")))
    End Sub

    Private Function log_lines(path As String) As String()
        ' Each log line carries a timestamp between "=" signs; replacing it with "= =" keeps the
        ' expected lines independent of the clock.
        Return IO.File.ReadAllLines(path).Select(Function(l) Text.RegularExpressions.Regex.Replace(l, "=\d{4}-\d\d-\d\d \d\d:\d\d:\d\d =", "= =")).ToArray()
    End Function

    <Fact>
    Public Sub command_line_analyses_logs_copies_and_runs_the_bat()
        Dim work As String = scratch("cmdline")
        Dim folder As String = IO.Path.Combine(work, "album", "disc1")
        Dim copy_to As String = IO.Path.Combine(work, "copy")
        Dim log As String = IO.Path.Combine(work, "run.txt")
        Dim bat As String = IO.Path.Combine(work, "after.bat")
        Dim wav As String
        IO.Directory.CreateDirectory(folder)
        IO.Directory.CreateDirectory(copy_to)
        wav = make_wav(folder, "t01.wav", tone(4410))
        write_bat(bat, "touch " & work & "/bat_ran")
        on_ui(Sub()
                  ' The arguments are a wav, a missing path, a .txt for the log, a .bat, -nc, a
                  ' folder and the folder the report is copied to.
                  set_args(wav, work & "/missing", log, bat, "-nc", folder, copy_to)
                  forms().Form1.Show()
                  ' The run is carried out from the program's timers, so messages must be pumped
                  ' for it to happen.
                  pump(3000)
                  ' Each path analysed or missing is logged in order with 0 or 1. The log, the
                  ' .bat, -nc and the copy folder are not logged as items.
                  Assert.Equal({"0= = " & wav & " = success", "1= = " & work & "/missing = could not find file/directory", "0= = " & folder & " = success"}, log_lines(log))
                  ' The wav's report name joins its parent folders and file name with underscores.
                  Assert.True(IO.File.Exists(IO.Path.Combine(dff_folder("html"), "album_disc1_t01.wav.html")))
                  Assert.True(IO.File.Exists(IO.Path.Combine(copy_to, "DigiFlawFinder-disc1.html")))
                  Assert.True(IO.File.Exists(work & "/bat_ran"))
                  ' -nc keeps the window open
                  Assert.True(forms().Form1.Visible)
                  Assert.Equal("DigiFlawFinder: disc1 (d)", forms().Form1.Text)

                  ' without -nc it closes, logging to the default log
                  set_args(folder)
                  forms().Form1.Close()
                  ' Closing and showing Form1 again starts a run with the new arguments.
                  forms().Form1.Show()
                  pump(2000)
                  Assert.False(forms().Form1.Visible)
                  Assert.Equal({"0= = " & folder & " = success"}, log_lines(IO.Path.Combine(dff_folder("log"), "cmdlinelog.txt")))
              End Sub)
    End Sub

    <Fact>
    Public Sub command_line_spawn_hands_the_run_to_a_new_copy()
        Dim work As String = scratch("spawn")
        Dim folder As String = IO.Path.Combine(work, "disc1")
        Dim home As String = IO.Path.Combine(work, "home")
        Dim bat As String = IO.Path.Combine(work, "end.bat")
        Dim first As Process
        Dim run As New ProcessStartInfo("mono")
        Dim log As String = IO.Path.Combine(home, "DigiFlawFinder", "log", "cmdlinelog.txt")
        Dim waited As Integer = 0
        IO.Directory.CreateDirectory(folder)
        make_wav(folder, "t01.wav", tone(4410))
        ' the spawned copy keeps its window open (-nc), so its .bat ends it
        write_bat(bat, "kill $PPID")
        ' -sp hands the folder and the .bat to a new copy of the program.
        run.Arguments = """" & GetType(Form1).Assembly.Location & """ -sp """ & folder & """ """ & bat & """"
        run.UseShellExecute = False
        ' The test expects the copies' Documents folder, and with it their log, under home.
        run.EnvironmentVariables("HOME") = home
        first = Process.Start(run)
        ' The first copy must end on its own within 30 s after handing the run off.
        Assert.True(first.WaitForExit(30000))
        ' The log is polled every 200 ms for up to 60 s while the spawned copy works.
        Do Until IO.File.Exists(log) Or waited > 60000
            Threading.Thread.Sleep(200)
            waited = waited + 200
        Loop
        Assert.Matches("^0=.* = " & folder & " = success", IO.File.ReadAllText(log))
    End Sub

End Class
