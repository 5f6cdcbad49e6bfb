''' <summary>
''' Checks the grid window (Form2) and the grid routines behind it: loading a saved grid file,
''' flagging and colouring cells, marking rows for the sub report, sending a row's time to a wav
''' editor, and saving the window's sizing. Grid files are written with "|" standing for tabs and
''' loaded through load_grid_from_file with Form1 shown. The flag tests call flag_row_cells directly
''' on an array filled the way a loaded grid is. Each on_ui job starts from reset settings, so a
''' test sets only the settings it needs.
''' </summary>
Public Class GridTests

    ''' <summary>
    ''' A grid file as find_flaws writes it: one line of 22 tab-separated fields per row.
    ''' </summary>
    Private Function grid_file(ParamArray rows() As String) As String
        ' scratch empties the folder on each call, so a new grid_file replaces the earlier one.
        Dim path As String = IO.Path.Combine(scratch("grid"), "saved.txt")
        IO.File.WriteAllLines(path, rows.Select(Function(r) r.Replace("|", Chr(9))))
        Return path
    End Function

    ''' <summary>
    ''' What File > Open Grid does once a file is chosen, with the main window open as it always is.
    ''' </summary>
    Private Sub open_grid(path As String)
        forms().Form1.Show()
        load_grid_from_file(path)
    End Sub

    ''' <summary>
    ''' A drop on the left channel (fields 1-8) half a second into t01, with the right channel
    ''' (fields 10-17) empty. Then come the flaw's file and its 9 s length, and the first file and
    ''' the 12.5 s stream total.
    ''' </summary>
    Private Const drop_row As String = "drop|000:00|.5000|000:00|.5000||.00200|1|||||||||||t01.wav|000:09.0000|t01.wav|000:12.5000"
    ''' <summary>
    ''' A vert on the right channel only, at 3.25 s into t02, whose length is 3.5 s.
    ''' </summary>
    Private Const vert_row As String = "vert||||||||||000:12|.2500|000:03|.2500||.00002|1|-3000|t02.wav|000:03.5000|t01.wav|000:12.5000"

    <Fact>
    Public Sub open_grid_fills_the_grid_window()
        Dim path As String = grid_file(drop_row, vert_row)
        on_ui(Sub()
                  open_grid(path)
                  forms().Form1.ShowGridToolStripMenuItem.PerformClick()
                  Assert.True(forms().Form2.Visible)
                  Assert.Equal("Grid for: t01.wav Time: 000:12.5000", forms().Form2.Text)
                  Assert.Equal(2, forms().Form2.DataGridView1.Rows.Count)
                  ' The 22 fields become 19 columns. Field 9, between the channels, has no column,
                  ' and the last two fields go to the title, so file field 10 (000:12) lands in
                  ' column 9.
                  Assert.Equal({"vert", "", "", "", "", "", "", "", "", "000:12", ".2500", "000:03", ".2500", "", ".00002", "1", "-3000", "t02.wav", "000:03.5000"},
                               forms().Form2.DataGridView1.Rows(1).Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)))
              End Sub)
    End Sub

    Private Function flags(ParamArray fields() As String) As Integer()
        ' Row 2 of g holds the line from column 1 on; g_flag is read back by grid column, 0 to 18.
        Dim g(4, 30) As String
        Dim g_flag(table_last_2 + 4) As Integer
        Dim i As Integer
        For i = 0 To fields.Length - 1
            g(2, i + 1) = fields(i)
        Next
        flag_row_cells(g, g_flag)
        Return g_flag
    End Function

    Private Function flagged(ParamArray line() As String) As Integer()
        ' Only the first argument is used; the result is the columns whose flag is above zero.
        Return Enumerable.Range(0, 19).Where(Function(i) flags(line(0).Split("|"c))(i) > 0).ToArray()
    End Function

    <Fact>
    Public Sub flags_follow_each_flaw_types_rules()
        ' long drops and clips flag Len; drops also flag a track's first and last second
        Assert.Equal({3, 4, 6}, flagged(drop_row))
        ' A clip of .00200 s on both channels flags both length columns, 6 and 14, while .00100 s
        ' flags nothing.
        Assert.Equal({6, 14}, flagged("clip|000:05|.0000|000:05|.0000||.00200|1|||000:05|.0000|000:05|.0000||.00200|1||t01.wav|000:09.0000"))
        Assert.Empty(flagged("clip|000:05|.0000|000:05|.0000||.00100|1|||||||||||t01.wav|000:09.0000"))
        ' verts flag repeats in Occ and strong ones in Value
        Assert.Equal({6, 8}, flagged("vert|000:05|.0000|000:05|.0000||.00005|2|-12000||||||||||t01.wav|000:09.0000"))
        ' vert_row flags the right channel's track-time columns, 11 and 12, because 3.25 s lies
        ' within a second of t02's 3.5 s end.
        Assert.Equal({11, 12}, flagged(vert_row))
        ' plateaus flag a level below flag_horz_value; untyped or mixed horzs flag the Flaw cell
        Assert.Equal({8, 16}, flagged("p-p|000:05|.0000|000:05|.0000||.00030|1|5000||000:05|.0000|000:05|.0000||.00030|1|-5000|t01.wav|000:09.0000"))
        ' The same plateaus at 25000 flag nothing, while at 5000 they flag both value columns.
        Assert.Empty(flagged("p-p|000:05|.0000|000:05|.0000||.00030|1|25000||000:05|.0000|000:05|.0000||.00030|1|-25000|t01.wav|000:09.0000"))
        Assert.Equal({0, 6}, flagged("m-|000:05|.0000|000:05|.0000||.00200|1|100||||||||||t01.wav|000:09.0000"))
        ' a plateau on one channel flags the Flaw cell when the other channel has a run
        Assert.Equal({0, 8}, flagged("p-|000:05|.0000|000:05|.0000||.00030|1|5000||000:05|.5000|000:05|.5000||.00030|1||t01.wav|000:09.0000"))
        ' This is the mirror of the case above: a right-channel plateau flags column 16 instead of
        ' 8.
        Assert.Equal({0, 16}, flagged("-p|000:05|.5000|000:05|.5000||.00030|1|||000:05|.0000|000:05|.0000||.00030|1|5000|t01.wav|000:09.0000"))
    End Sub

    <Fact>
    Public Sub near_track_boundary_uses_the_whole_track_length()
        ' 004:10.5000 counts its minutes, making 250.5 s; a time of 249.3 s is 1.2 s before that
        ' end, so 0.
        Assert.Equal(0, near_track_boundary("004:09", ".3000", ".01000", "004:10.5000"))
        ' 249.99 s lies within a second of 250.5 s, so -1.
        Assert.Equal(-1, near_track_boundary("004:09", ".9900", ".01000", "004:10.5000"))
        ' 0.9 s lies within the track's first second, so -1.
        Assert.Equal(-1, near_track_boundary("000:00", ".9000", ".01000", "004:10.5000"))
        ' An empty time, as on a channel with no flaw, gives 0.
        Assert.Equal(0, near_track_boundary("", "", "", "004:10.5000"))
    End Sub

    <Fact>
    Public Sub the_grid_colours_flagged_cells()
        Dim path As String = grid_file(drop_row, "-p|000:05|.5000|000:05|.5000||.00030|1|||000:05|.0000|000:05|.0000||.00030|1|5000|t01.wav|000:09.0000")
        on_ui(Sub()
                  open_grid(path)
                  ' In row 0 the flagged track-time cells 3 and 4 are green and the length cell 6
                  ' is cyan.
                  Assert.Equal({Color.LightGreen, Color.LightGreen, Color.LightCyan}, {3, 4, 6}.Select(Function(i) forms().Form2.DataGridView1.Rows(0).Cells(i).Style.BackColor))
                  Assert.Equal(Color.LightCyan, forms().Form2.DataGridView1.Rows(1).Cells(0).Style.BackColor)
                  ' -1 is True in VB; the brighter colours show once the grid is opened again.
                  settings().gridcolorsbright = -1
                  open_grid(path)
                  Assert.Equal({Color.MediumSpringGreen, Color.MediumSpringGreen, Color.Cyan}, {3, 4, 6}.Select(Function(i) forms().Form2.DataGridView1.Rows(0).Cells(i).Style.BackColor))
              End Sub)
    End Sub

    Private Sub click_filename(row As Integer)
        ' Column 17 holds the file name; calling the handler stands in for a click on that cell.
        call_private(forms().Form2, "DataGridView1_CellClick", forms().Form2.DataGridView1, New DataGridViewCellEventArgs(17, row))
    End Sub

    <Fact>
    Public Sub marked_rows_go_to_the_sub_report()
        ' Rows are a drop at 0:00, a drop at 0:04, the vert, and row 3, the first drop again.
        Dim path As String = grid_file(drop_row, drop_row.Replace("000:00|.5000|000:00", "000:04|.5000|000:04"), vert_row, drop_row)
        Dim report As String = IO.Path.Combine(scratch("subreport"), "sub.txt")
        on_ui(Sub()
                  open_grid(path)
                  forms().Form2.Show()
                  click_filename(3)
                  Assert.Equal(Color.DarkRed, forms().Form2.DataGridView1.Rows(3).Cells(17).Style.ForeColor)
                  click_filename(3)
                  ' A second click on a marked row clears its mark.
                  Assert.Equal(Color.Empty, forms().Form2.DataGridView1.Rows(3).Cells(17).Style.ForeColor)
                  ' Rows 0 to 2 are marked and row 3 is left unmarked, so the repeated drop is
                  ' kept out of the report.
                  click_filename(0)
                  click_filename(1)
                  click_filename(2)
                  forms().Form2.SubReportToolStripMenuItem.PerformClick()
                  ' Without subreportfile set, the click only shows this message.
                  Assert.Equal({"must first enter sub report output filename on options window"}, messages)
                  settings().subreportfile = report
                  forms().Form2.SubReportToolStripMenuItem.PerformClick()
              End Sub)
        ' Rows of the same type and file merge into one entry with their times joined by commas.
        ' Files appear without .wav, and times come from the track columns (the vert at 0:03, not
        ' 0:12).
        Assert.Equal("drop t01 0:00, 0:04; vert t02 0:03", IO.File.ReadAllText(report))
    End Sub

    <Fact>
    Public Sub editor_times_are_padded_and_kept_inside_the_stream()
        Dim s1 As String = "", s2 As String = ""
        on_ui(Sub()
                  ' Results come back through s1 and s2; 12.5 is the stream's total length in
                  ' seconds.
                  forms().Form2.fmt_cooledit_time("000:01.1338", ".00045", s1, s2, 12.5)
                  Assert.Equal({"0:01.128", "0:01.139"}, {s1, s2})
                  ' a start before 0 moves the end out by as much
                  forms().Form2.fmt_cooledit_time("000:00.0010", ".01000", s1, s2, 12.5)
                  Assert.Equal({"0:00.000", "0:00.030"}, {s1, s2})
                  ' an end past the total moves the start in by as much (12.470, cut to whole milliseconds)
                  forms().Form2.fmt_cooledit_time("000:12.4950", ".01000", s1, s2, 12.5)
                  Assert.Equal({"0:12.469", "0:12.500"}, {s1, s2})
                  ' An empty start time gives two empty strings.
                  forms().Form2.fmt_cooledit_time("", ".01000", s1, s2, 12.5)
                  Assert.Equal({"", ""}, {s1, s2})
              End Sub)
    End Sub

    <Fact>
    Public Sub show_next_and_previous_send_the_row_to_the_editor()
        Dim path As String = grid_file(drop_row, vert_row)
        Dim script As String = IO.Path.Combine(dff_folder("log"), "digiflawfinder_grid_sendkeys.vbs")
        Dim sent As New List(Of String)
        on_ui(Sub()
                  Dim editor As New Form()
                  open_grid(path)
                  forms().Form2.Show()
                  forms().Form2.Menu_Show.PerformClick()
                  ' With no editor chosen, Show only reports this message.
                  Assert.Equal({"need to have a compatible wav editor selected in options"}, messages)

                  ' the editor's window, found by the grid file's name; the keys go through the script
                  editor.Text = "t01.wav"
                  editor.Show()
                  ' With alternate_sendkeys set, the keys are written to the .vbs file read below
                  ' rather than sent directly.
                  settings().waveditor = "cooledit"
                  settings().alternate_sendkeys = -1
                  messages.Clear()
                  forms().Form2.Menu_Show.PerformClick()
                  sent.Add(IO.File.ReadAllText(script))
                  ' The row being shown has its time cells highlighted in LightYellow.
                  Assert.Equal(Color.LightYellow, forms().Form2.DataGridView1.Rows(0).Cells(1).Style.BackColor)
                  Assert.Equal(Color.LightYellow, forms().Form2.DataGridView1.Rows(0).Cells(2).Style.BackColor)

                  ' the right channel's time when the left is empty, with the custom keys
                  settings().waveditor = "custom"
                  settings().customkeys1 = "^o"
                  settings().customkeys2 = "+{TAB}"
                  settings().customkeys3 = "~"
                  ' Next clears the earlier highlight and moves to row 1.
                  forms().Form2.Menu_next.PerformClick()
                  sent.Add(IO.File.ReadAllText(script))
                  Assert.Equal(Color.Empty, forms().Form2.DataGridView1.Rows(0).Cells(1).Style.BackColor)
                  Assert.Equal(Color.LightYellow, forms().Form2.DataGridView1.Rows(1).Cells(9).Style.BackColor)
                  ' there is no Windows Script Host here, so each ends in the window message
                  Assert.Equal({"could not find wav viewer window titled: t01.wav", "could not find wav viewer window titled: t01.wav"}, messages)

                  messages.Clear()
                  forms().Form2.Menu_next.PerformClick()
                  ' A double-click on a cell of row 0 sends that row.
                  call_private(forms().Form2, "DataGridView1_CellContentDoubleClick", forms().Form2.DataGridView1, New DataGridViewCellEventArgs(1, 0))
                  forms().Form2.Menu_Previous.PerformClick()
                  forms().Form2.Menu_Previous.PerformClick()
                  Assert.Equal({"at end of grid", "could not find wav viewer window titled: t01.wav", "could not find wav viewer window titled: t01.wav", "at beginning of grid"}, messages)
              End Sub)
        ' Cool Edit's keys: %VV, then the start time followed by TAB, then the end time with TAB
        ' and ENTER. Both times are the widened span around the drop at 0.5 s in the stream.
        Assert.Equal("set WshShell = WScript.CreateObject(""WScript.Shell"")" & vbCrLf &
                     "WshShell.SendKeys ""%VV""" & vbCrLf &
                     "WshShell.SendKeys ""0:00.493{TAB}""" & vbCrLf &
                     "WshShell.SendKeys ""0:00.507{TAB}{ENTER}""" & vbCrLf, sent(0))
        ' customkeys1 goes first, customkeys2 follows the start and customkeys3 the end; the times
        ' surround the vert's stream time, 12.25 s.
        Assert.Equal("set WshShell = WScript.CreateObject(""WScript.Shell"")" & vbCrLf &
                     "WshShell.SendKeys ""^o""" & vbCrLf &
                     "WshShell.SendKeys ""0:12.244+{TAB}""" & vbCrLf &
                     "WshShell.SendKeys ""0:12.255~""" & vbCrLf, sent(1))
    End Sub

    <Fact>
    Public Sub grid_sizing_is_saved_restored_and_applied_on_the_next_load()
        Dim saved As String = ""
        on_ui(Sub()
                  forms().Form2.Show()
                  forms().Form2.DataGridView1.Columns(0).Width = 77
                  forms().Form2.SaveCurrentToolStripMenuItem.PerformClick()
                  saved = settings().gridsizing
                  ' Height and width are written first, each as five digits.
                  Assert.StartsWith(Format(forms().Form2.Height, "00000") & "," & Format(forms().Form2.Width, "00000") & ",00077,", saved)
                  ' "HHHHH,WWWWW" is 11 characters, and each of the 19 columns adds a comma and
                  ' five digits: 11 + 114 = 125.
                  Assert.Equal(11 + 19 * 6, Len(saved))

                  forms().Form2.RestoreDefaultToolStripMenuItem.PerformClick()
                  ' Restore Default empties the setting, and the change takes effect when the next
                  ' grid opens.
                  Assert.Equal("", settings().gridsizing)
                  Assert.Equal({"Confirm Save Current Grid Settings", "Confirm Restore Default Grid Settings when next grid is opened"}, messages)

                  ' A changed width for column 0 shows that a fresh Form2 applies the saved sizing
                  ' on load.
                  settings().gridsizing = saved.Replace(",00077,", ",00088,")
                  forms().Form2.Close()
                  forms().Form2.Show()
                  Assert.Equal(88, forms().Form2.DataGridView1.Columns(0).Width)
              End Sub)
    End Sub

    <Fact>
    Public Sub resizing_the_grid_window_or_a_column_moves_the_filename_column()
        on_ui(Sub()
                  Dim filename_width, grid_width As Integer
                  forms().Form2.Show()
                  filename_width = forms().Form2.DataGridView1.Columns(17).Width
                  grid_width = forms().Form2.DataGridView1.Width
                  forms().Form2.DataGridView1.Columns(0).Width = forms().Form2.DataGridView1.Columns(0).Width + 30
                  ' The grid widens by exactly what the column gained.
                  Assert.Equal(grid_width + 30, forms().Form2.DataGridView1.Width)
                  ' Filename takes the window's growth beyond the other columns' growth
                  forms().Form2.Width = forms().Form2.Width + 100
                  ' 100 more pixels of window minus the 30 already taken by column 0 leaves 70 for
                  ' Filename.
                  Assert.Equal(filename_width + 70, forms().Form2.DataGridView1.Columns(17).Width)
              End Sub)
    End Sub

End Class
