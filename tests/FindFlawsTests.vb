''' <summary>
''' Drives Form1's find-flaws button end to end on generated .wav files and checks what it leaves
''' behind: grid file rows, the grid window, the HTML report and message boxes. Each test builds its
''' files first and then clicks inside on_ui. on_ui first resets settings and messages and deletes
''' the Documents\DigiFlawFinder folder, so results read after on_ui come from files written during
''' that job. The refusal test patches single header fields of a valid file. The cancel test uses a
''' one-millisecond timer that can fire while a find is running.
''' </summary>
Public Class FindFlawsTests

    <Fact>
    Public Sub find_flaws_reports_a_folder_as_one_stream_with_track_times()
        ' The folder's last part, disc1, becomes the window title and the name of the grid and
        ' HTML files.
        Dim folder As String = IO.Path.Combine(scratch("find"), "album", "disc1")
        Dim rows As List(Of String())
        Dim html As String
        IO.Directory.CreateDirectory(folder)
        ' t01 is one second (44100 frames) and t02 is three seconds, so the stream is 4 s long and
        ' t02 starts 1 s in; each flaw in t02 appears in the stream columns one second later than
        ' in the track columns.
        make_wav(folder, "t01.wav", tone(44100))
        make_wav(folder, "t02.wav", flawed())
        on_ui(Sub()
                  forms().Form1.Show()
                  drop(folder)
                  forms().Form1.findflaws.PerformClick()
                  Assert.Equal("DigiFlawFinder: disc1 (d)", forms().Form1.Text)
                  rows = grid_rows("disc1")
                  ' the grid window is filled from the grid file
                  Assert.Equal(rows.Count, forms().Form2.DataGridView1.Rows.Count)
                  ' The title comes from the last two fields of the first grid row: the first file
                  ' and the stream's total length.
                  Assert.Equal("Grid for: t01.wav Time: 000:04.0000", forms().Form2.Text)
                  ' the horz row's Flaw cell and the cells of a flaw near its track's start are flagged
                  Assert.Equal(Color.LightCyan, forms().Form2.DataGridView1.Rows(2).Cells(0).Style.BackColor)
                  Assert.Equal(Color.LightGreen, forms().Form2.DataGridView1.Rows(2).Cells(3).Style.BackColor)
              End Sub)
        ' global time, then the time in the track the flaw is in
        Assert.Equal({"drop", "000:02", ".1338", "000:01", ".1338", "", ".00045", "1"}, rows(0).Take(8))
        ' As with the drop row above (frame 50000 gives 50000/44100 = 1.1338 s in t02 and 2.1338 s
        ' in the stream; 20 frames last .00045 s), the clip at frame 60000 is 1.3605 s in and
        ' 5/44100 = .00011 s long.
        Assert.Equal({"clip", "000:02", ".3605", "000:01", ".3605", "", ".00011", "1"}, rows(1).Take(8))
        ' The flat stretch starts at 30870/44100 = .7000 s in t02 and its 300 frames last .00678
        ' s; 4998 is 5000 - 2, its lowest sample. Rows come out drop, clip, then this one, not in
        ' time order.
        Assert.Equal({"-", "000:01", ".7000", "000:00", ".7000", "", ".00678", "1", "4998"}, rows(2).Take(9))
        ' the right channel finds the same flat stretch as the left
        Assert.Equal(rows(2).Skip(1).Take(8), rows(2).Skip(10).Take(8))
        ' The spike at frame 110250 is 2.5 s into t02, so 3.5 s into the stream.
        Assert.Contains(rows, Function(r) r(0) = "vert" And r(1) = "000:03" And r(2) = ".5000")
        ' From field 18 on: the flaw's file and its length, then the first file and the stream's
        ' total.
        Assert.Equal({"t02.wav", "000:03.0000", "t01.wav", "000:04.0000"}, rows(0).Skip(18))
        html = IO.File.ReadAllText(IO.Path.Combine(dff_folder("html"), "disc1.html"))
        ' The HTML report shades the horz row's Flaw cell #CCFFFF and writes the drop type in
        ' capitals.
        Assert.Contains("<td align=right bgcolor=#CCFFFF width=5%>-</td>", html)
        Assert.Contains("<td align=right width=10%>DROP</td><td align=right width=20%>.00045</td><td align=right width=10%>1</td>", html)
    End Sub

    <Fact>
    Public Sub a_clean_file_gives_no_flaws_found()
        Dim wav As String = make_wav(scratch("clean"), "t01.wav", tone(44100))
        on_ui(Sub()
                  choose("t01.wav (f)", wav)
                  forms().Form1.findflaws.PerformClick()
              End Sub)
        Assert.Contains("No Flaws Found", IO.File.ReadAllText(IO.Path.Combine(dff_folder("html"), "t01.wav.html")))
        ' A clean file still gets a single grid row, marked in field 0, carrying the file names
        ' and lengths.
        Assert.Equal({"no flaws found", "000:01.0000", "t01.wav", "000:01.0000"}, grid_rows("t01.wav").Single().Skip(18))
    End Sub

    ''' <summary>
    ''' Writes a short .wav and changes the header bytes at offset.
    ''' </summary>
    Private Function patched(folder As String, offset As Integer, bytes() As Byte) As String
        ' Each file is named after its offset so the cases don't overwrite one another; 4410
        ' frames are 0.1 s.
        Dim path As String = make_wav(folder, "p" & offset & ".wav", tone(4410))
        Using f As IO.FileStream = IO.File.OpenWrite(path)
            f.Position = offset
            f.Write(bytes, 0, bytes.Length)
        End Using
        Return path
    End Function

    <Fact>
    Public Sub find_flaws_refuses_files_it_cannot_read()
        Dim folder As String = scratch("refuse")
        Dim good As String = make_wav(folder, "a.wav", tone(4410))
        ' Offsets follow write_wav's header: 0 RIFF id, 8 WAVE id, 16 fmt size, 20 format code, 22
        ' channels, 24 sample rate, 34 bits per sample, 36 data id, 40 data length. A data length
        ' of 4410*4 - 2 = 17638 against the 17640 bytes written gets the shntool hint, while a fmt
        ' size of 1000000 gets the same message without it.
        Dim cases As New List(Of Tuple(Of String(), String)) From {
            Tuple.Create(New String() {}, "no files selected"),
            Tuple.Create({folder & "/gone.wav"}, "file no longer exists at this location: "),
            Tuple.Create({patched(folder, 0, Text.Encoding.ASCII.GetBytes("RIFX"))}, "bad RIFF: "),
            Tuple.Create({patched(folder, 8, Text.Encoding.ASCII.GetBytes("WAVX"))}, "bad WAVE: "),
            Tuple.Create({patched(folder, 24, BitConverter.GetBytes(22050))}, "sample rate on this file: "),
            Tuple.Create({good, make_wav(folder, "b.wav", tone(4800, 48000), 48000)}, "change in sample rate on this file: "),
            Tuple.Create({patched(folder, 34, BitConverter.GetBytes(CShort(8)))}, "significant_bits on this file: "),
            Tuple.Create({patched(folder, 22, BitConverter.GetBytes(CShort(1)))}, "channels on this file: "),
            Tuple.Create({patched(folder, 20, BitConverter.GetBytes(CShort(3)))}, "compression code on this file: "),
            Tuple.Create({patched(folder, 36, Text.Encoding.ASCII.GetBytes("junk"))}, "could not find data chunk - not a standard wav file: "),
            Tuple.Create({patched(folder, 40, BitConverter.GetBytes(4410 * 4 - 2))}, "bad wav chunk length: .*p40.wav -- try running shntool"),
            Tuple.Create({patched(folder, 16, BitConverter.GetBytes(1000000))}, "bad wav chunk length: .*p16.wav$"),
            Tuple.Create({folder & "/a.wav.txt"}, "no wav selected: ")}
        ' The .txt file exists, so its case turns on the extension rather than on a missing file.
        IO.File.WriteAllText(folder & "/a.wav.txt", "")
        on_ui(Sub()
                  For Each c In cases
                      messages.Clear()
                      choose("refused (d)", c.Item1)
                      forms().Form1.findflaws.PerformClick()
                      ' Single() requires exactly one message per case, and the "^" anchors the
                      ' expected text at its start.
                      Assert.Matches("^" & c.Item2, messages.Single())
                      Assert.False(IO.File.Exists(IO.Path.Combine(dff_folder("html"), "refused.html")))
                  Next
              End Sub)
    End Sub

    ''' <summary>
    ''' Makes the fmt chunk of a .wav 18 bytes long, as some editors write it.
    ''' </summary>
    Private Function with_fmt_extension(path As String) As String
        Dim bytes As New List(Of Byte)(IO.File.ReadAllBytes(path))
        ' Index 36 is just past the 16-byte fmt body, which starts at 20, so two zero bytes
        ' lengthen it to 18.
        bytes.InsertRange(36, New Byte(1) {})
        bytes(16) = 18
        ' The RIFF size is rewritten. For tone(88200) the file is 44 + 352800 = 352844 bytes and
        ' 352846 after the insert. Once the old size is removed, Count is 352842, and 352842 - 4 =
        ' 352838, the final length minus 8.
        bytes.RemoveRange(4, 4)
        bytes.InsertRange(4, BitConverter.GetBytes(bytes.Count - 4))
        IO.File.WriteAllBytes(path, bytes.ToArray())
        Return path
    End Function

    <Fact>
    Public Sub cancel_and_closing_the_window_stop_the_find_without_a_report()
        Dim folder As String = scratch("cancel")
        Dim wav As String = make_wav(folder, "t01.wav", tone(88200))
        Dim wav_fmt_18 As String = with_fmt_extension(make_wav(folder, "t02.wav", tone(88200)))
        on_ui(Sub()
                  ' The timer's Tick runs on the UI thread, so it fires only while the find lets
                  ' the message loop run.
                  Dim stopper As New Timer()
                  Dim stop_find As Action = Nothing
                  Dim cancel_click As Action = Sub() forms().Form1.cancel.PerformClick()
                  stopper.Interval = 1
                  AddHandler stopper.Tick, Sub()
                                               ' Stopping first makes each case fire once; Start
                                               ' re-arms it for the next case.
                                               stopper.Stop()
                                               stop_find()
                                           End Sub
                  ' Three cases: Cancel during a plain file, Cancel during a file with an 18-byte
                  ' fmt chunk, and closing Form1.
                  For Each c In {Tuple.Create(cancel_click, wav), Tuple.Create(cancel_click, wav_fmt_18), Tuple.Create(New Action(Sub() forms().Form1.Close()), wav)}
                      stop_find = c.Item1
                      choose("cancelled (d)", c.Item2)
                      stopper.Start()
                      forms().Form1.findflaws.PerformClick()
                      Assert.False(IO.File.Exists(IO.Path.Combine(dff_folder("html"), "cancelled.html")))
                  Next
                  ' Only the two Cancel clicks ask for confirmation, answered Yes by the helpers;
                  ' closing the window asks nothing.
                  Assert.Equal({"Confirm Cancel Find", "Confirm Cancel Find"}, messages)
              End Sub)
    End Sub

End Class
