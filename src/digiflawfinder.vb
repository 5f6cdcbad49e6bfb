''' <summary>
''' Scans sorted 16-bit stereo PCM WAV files as one continuous stream for four flaw kinds: runs of
''' zero samples (drops), full-scale runs (clips), flat stretches (horzs) and sharp spikes (verts).
''' find_flaws stores each frame with its first three differences in a 2001-slot ring. Once 1000
''' frames are held, it runs process_drops, process_clips, process_horzs and process_verts in that
''' order on the frame 1000 slots back, and these add to per-second tables. It then writes an HTML
''' report and a tab-separated grid file, which load_grid_from_file shows with flag_row_cells's
''' colors. cmdline_process repeats this for each command-line argument and logs through
''' display_msgbox.
''' </summary>
Module digiflawfinder

    '
    ' ====================================================
    ' html building blocks
    ' ====================================================
    '

    Public Const g_html_head1 As String = "<html><head><title>"
    Public Const g_html_head2 As String = "</title></head><body bgcolor=#FFFFF0>"
    ''' <summary>
    ''' The three link parts build &lt;A HREF="target"&gt;text&lt;/A&gt;; each doubled quote inside
    ''' a string literal yields one quote mark in the output.
    ''' </summary>
    Public Const g_html_link1 As String = "<A HREF="""
    Public Const g_html_link2 As String = """>"
    Public Const g_html_link3 As String = "</A>"
    Public Const g_html_trailer As String = "</body></html>"
    Public Const g_html_hr As String = "<HR>"
    Public Const g_html_br As String = "<BR>"
    Public Const g_html_p As String = "<P>" 'newest browsers now start new line on opening p tag and end previous line
    Public Const g_html_font_size_minus_1 As String = "<FONT SIZE=-1>"
    Public Const g_html_font_size_plus_1 As String = "<FONT SIZE=+1>"
    Public Const g_html_font_size_plus_2 As String = "<FONT SIZE=+2>"
    Public Const g_html_font_size_off As String = "</FONT>"
    Public Const g_html_head_1_on As String = "<h2><center>"
    Public Const g_html_head_1_off As String = "</center></h2>"
    ''' <summary>
    ''' The borderless table frames the page title in html_write_heading; the bordered one holds the
    ''' flaw rows and the track headings.
    ''' </summary>
    Public Const g_html_start_table_header As String = "<table border=0 cellpadding=4 width= 100%>"
    Public Const g_html_start_table As String = "<table border=1 cellpadding=4 width= 100%>"
    Public Const g_html_end_table As String = "</table>"
    Public Const g_html_add_item As String = "<td>"
    Public Const g_html_add_item_right As String = "<td align=right>"
    Public Const g_html_end_item As String = "</td>"
    Public Const g_html_add_row As String = "<tr>"
    Public Const g_html_end_row As String = "</tr>"
    Public Const g_html_add_head As String = "<th>"
    Public Const g_html_end_head As String = "</th>"
    ''' <summary>
    ''' Width pieces combine as g_html_add_width_item &amp; "18" &amp; g_html_add_width_end, giving
    ''' &lt;td width=18%&gt;; html_write_table_row_fmt builds header cells the same way from
    ''' g_html_add_width_head.
    ''' </summary>
    Public Const g_html_add_width_item As String = "<td width="
    Public Const g_html_add_width_end As String = "%>"
    Public Const g_html_add_width_head As String = "<th width="
    Public Const g_html_center_on As String = "<center>"
    Public Const g_html_center_off As String = "</center>"
    Public Const g_html_bold_on As String = "<b>"
    Public Const g_html_bold_off As String = "</b>"
    Public Const g_html_nbsp As String = "&nbsp;"

    ''' <summary>
    ''' Upper bound of the column index in the four table arrays below. Their first index is the
    ''' table number: 1 track heading, 2 flaw rows, 3 section title, 4 totals. Columns count from 1.
    ''' </summary>
    Public Const g_html_table_width_max As Integer = 30
    ''' <summary>
    ''' Column widths as percent strings, kept per table and column.
    ''' </summary>
    Public g_html_table_width(4, g_html_table_width_max) As String
    ''' <summary>
    ''' Cell texts of the row being built. For table 2, columns 1 to 18 go to the HTML report.
    ''' write_table_row_to_tab_file also writes columns 19 to 22 (track short name, track length,
    ''' first file's short name, total length) to the grid file.
    ''' </summary>
    Public g_html_table(4, g_html_table_width_max) As String
    ''' <summary>
    ''' Opening tag for each cell of the current row. An empty string makes html_write_table_row_fmt
    ''' fall back to a plain width-only cell; a filled one carries alignment and a flag background.
    ''' </summary>
    Public g_html_table_fmt(4, g_html_table_width_max) As String
    Public g_html_table_heading(4, g_html_table_width_max) As String
    ''' <summary>
    ''' Last HTML column of each table, set in find_flaws; write_table_row_to_tab_file writes four
    ''' columns past it.
    ''' </summary>
    Public g_html_table_last(4) As Integer
    Public Const g_html_table_max As Integer = 30

    '
    ' main logic starts here
    '

    Public Const file_root As String = "DigiFlawFinder"
    ''' <summary>
    ''' Ring period. adjust_rolling_index wraps at fbmax, so only slots 0 to 2000 are used, although
    ''' the arrays declared with (fbmax) also have a slot 2001. The frame under test sits 1000 slots
    ''' behind the newest, which leaves 1000 later and 1000 earlier frames in the ring.
    ''' </summary>
    Const fbmax As Integer = 2001

    '
    ' -------------------------------
    ' variables global to main module
    ' -------------------------------
    '
    Public fn() As String
    ''' <summary>
    ''' Byte size of each file, in the same sorted order as fn; summed into flen_tot.
    ''' </summary>
    Public flen() As Long

    ''' <summary>
    ''' File names with folders removed by file_shorten, written to the grid file.
    ''' </summary>
    Public fn_short() As String
    ''' <summary>
    ''' Frame count of each file (data chunk bytes / 4), summed over its data chunks; also the track
    ''' length shown in headings.
    ''' </summary>
    Public data_chunk_length() As Long
    ''' <summary>
    ''' Index of each file's first frame within the combined stream of all files, so it equals the
    ''' frame total of all earlier files. fmt_time_filename and fmt_time_filename_parse use it to
    ''' find the track of a global frame.
    ''' </summary>
    Public data_start() As Long
    ''' <summary>
    ''' Sample rate of the first fmt chunk read. Every later fmt chunk must match it, and it turns
    ''' frame counts into seconds and second indexes throughout.
    ''' </summary>
    Dim last_sample_rate As Long


    Public Const root_caption = "DigiFlawFinder"

    '
    ' --------------------------
    ' globals needed for purpose
    ' --------------------------
    '
    Public tab_char As String
    Public new_line_char As String

    ''' <summary>
    ''' find_flaws stops when it reads -1 here at a progress check; the value is set outside this
    ''' module.
    ''' </summary>
    Public cancel_find As Integer

    ''' <summary>
    ''' Nonzero makes display_msgbox append to the command-line log instead of showing a box;
    ''' cmdline_process sets it back to 0 when it ends.
    ''' </summary>
    Public cmdline_folder_last As Integer
    ''' <summary>
    ''' The current command-line argument, named in each log line.
    ''' </summary>
    Public cmdline_folder As String
    ''' <summary>
    ''' Log file path. cmdline_process fills it with cmdline_default_txt when empty, and
    ''' display_msgbox switches it to the default after a failed write.
    ''' </summary>
    Public cmdline_txt As String
    Public cmdline_default_txt As String
    Public cmdline_bat As String
    ''' <summary>
    ''' Set to 0 before each argument and to -1 by any logged message or failed log write; only a
    ''' run that leaves it at 0 gets a success line.
    ''' </summary>
    Public cmdline_error As Integer
    ''' <summary>
    ''' -1 once both the chosen log and the default log could not be written; cmdline_process then
    ''' skips the remaining file and folder arguments.
    ''' </summary>
    Public cmdline_log_error As Integer
    ''' <summary>
    ''' 0 for an argument that is neither a file nor a folder, 1 for an existing file, 2 for an
    ''' existing folder.
    ''' </summary>
    Public cmdline_folder_type As Integer
    Public cmdline_no_close As Integer
    Public cmdline_spawn As Integer
    ''' <summary>
    ''' -1 after a folder argument was loaded, 0 after a single file.
    ''' </summary>
    Public have_one_directory As Integer

    ''' <summary>
    ''' Total bytes of all selected files: the denominator of the progress bar and the basis for
    ''' sizing the per-second tables.
    ''' </summary>
    Public flen_tot As Long

    ''' <summary>
    ''' Path of the latest HTML report; cmdline_process copies it after all arguments are done.
    ''' </summary>
    Private file_html As String = ""
    ''' <summary>
    ''' Destination folder taken from the arguments that follow a folder argument; empty means no
    ''' copy.
    ''' </summary>
    Public copy_dgf_html_to_folder As String = ""

    ''' <summary>
    ''' Eight parallel rings with one slot per frame: raw samples per channel and their first,
    ''' second and third differences, each difference taken against the previous slot. Example: left
    ''' samples 10, 15, 25 in consecutive slots give first differences 5 and 10 and a second
    ''' difference of 5.
    ''' </summary>
    Private fbleft(fbmax) As Long
    Private fbright(fbmax) As Long
    Private fbleft_v(fbmax) As Long
    Private fbright_v(fbmax) As Long
    Private fbleft_a(fbmax) As Long
    Private fbright_a(fbmax) As Long
    Private fbleft_j(fbmax) As Long
    Private fbright_j(fbmax) As Long
    ''' <summary>
    ''' Slot that receives the next frame; the frame under test is always adjust_rolling_index(fbcur
    ''' - 1000).
    ''' </summary>
    Private fbcur As Long
    ''' <summary>
    ''' Audio bytes processed so far across all files, 4 per frame. fb_i - 4000 is the byte offset
    ''' of the frame under test, and that value over 4 is its global frame index.
    ''' </summary>
    Private fb_i As Long
    ''' <summary>
    ''' 0 while files are read, then the last audio byte offset (total audio bytes - 1). The end
    ''' guards in process_clips, process_horzs and process_verts test it only when it is nonzero, so
    ''' they act only during the flush.
    ''' </summary>
    Private fb_i_last As Long

    Const drop_repeat_sensitivity As Integer = 8 'min sequential number to trigger drop detection

    ''' <summary>
    ''' Per-second tables, indexed by the second (start frame \ sample rate) in which a run began.
    ''' first holds the start frame of the first run in that second. cnt holds the frames of all
    ''' runs begun there, including frames past the second's end. occ holds the number of runs.
    ''' </summary>
    Private sec_drop_tbl_first_left() As Long, sec_drop_tbl_first_right() As Long
    Private sec_drop_tbl_cnt_left() As Long, sec_drop_tbl_cnt_right() As Long
    Private sec_drop_tbl_occ_left() As Long, sec_drop_tbl_occ_right() As Long
    ''' <summary>
    ''' Second index of the run in progress, kept so each further frame of that run adds to the
    ''' second where it began.
    ''' </summary>
    Private drop_right_j As Long, drop_left_j As Long
    ''' <summary>
    ''' Consecutive zero frames seen so far per channel; process_horzs reads them to refuse a horz
    ''' while the channel is at zero.
    ''' </summary>
    Private left_drop_cnt As Long, right_drop_cnt As Long

    Const clip_repeat_sensitivity As Integer = 2 'min sequential number to trigger clip detection

    Private sec_clip_tbl_first_left() As Long, sec_clip_tbl_first_right() As Long
    Private sec_clip_tbl_cnt_left() As Long, sec_clip_tbl_cnt_right() As Long
    Private sec_clip_tbl_occ_left() As Long, sec_clip_tbl_occ_right() As Long
    ''' <summary>
    ''' Second index of the clip run in progress per channel.
    ''' </summary>
    Private clip_right_j As Long, clip_left_j As Long
    ''' <summary>
    ''' Consecutive full-scale frames per channel, also read by process_horzs.
    ''' </summary>
    Private left_clip_cnt As Long, right_clip_cnt As Long

    Private sec_horz_tbl_first_left() As Long, sec_horz_tbl_first_right() As Long
    Private sec_horz_tbl_cnt_left() As Long, sec_horz_tbl_cnt_right() As Long
    Private sec_horz_tbl_occ_left() As Long, sec_horz_tbl_occ_right() As Long
    ''' <summary>
    ''' Letters describing the horzs begun in each second: d, p or m, or empty when none was set.
    ''' </summary>
    Private sec_horz_tbl_type_left() As String, sec_horz_tbl_type_right() As String
    ''' <summary>
    ''' Sample value with the largest magnitude among the horz run starts of each second, sign kept.
    ''' </summary>
    Private sec_horz_tbl_max_left() As Long, sec_horz_tbl_max_right() As Long
    Private horz_right_j As Long, horz_left_j As Long
    ''' <summary>
    ''' Length of the horz run in progress per channel, 0 when none is open.
    ''' </summary>
    Private left_horz_cnt As Long, right_horz_cnt As Long
    ''' <summary>
    ''' Global frame index of the last frame that matched a horz, per channel; a new run may not
    ''' begin within one window of it.
    ''' </summary>
    Private left_last_horz_matched_sample As Long, right_last_horz_matched_sample As Long

    Const vert_repeat_sensitivity As Integer = 1 'min sequential number to trigger vert detection

    Private sec_vert_tbl_first_left() As Long, sec_vert_tbl_first_right() As Long
    Private sec_vert_tbl_cnt_left() As Long, sec_vert_tbl_cnt_right() As Long
    Private sec_vert_tbl_occ_left() As Long, sec_vert_tbl_occ_right() As Long
    ''' <summary>
    ''' Third difference with the largest magnitude among the vert occurrences of each second.
    ''' </summary>
    Private sec_vert_tbl_max_left() As Long, sec_vert_tbl_max_right() As Long
    Private vert_right_j As Long, vert_left_j As Long
    ''' <summary>
    ''' Spike counters per channel; process_verts resets them right after counting.
    ''' </summary>
    Private left_vert_cnt As Long, right_vert_cnt As Long

    ''' <summary>
    ''' Number of HTML columns in table 2 and the base size of the flag arrays (table_last_2 + 4).
    ''' It is declared without a type, so it is an Object and its uses are late-bound.
    ''' </summary>
    Public table_last_2 = 18
    ''' <summary>
    ''' Frame counts above which a Len cell is highlighted. flag_row_cells compares them with
    ''' seconds by dividing by 44100, so 50 becomes about 0.00113 s.
    ''' </summary>
    Public flag_drop_cnt = 50
    Public flag_clip_cnt = 50
    Public flag_horz_cnt = 50
    ''' <summary>
    ''' For verts, the Len cell is highlighted when Occ reaches this value (flag_row_cells) or when
    ''' the frame count exceeds it (find_flaws).
    ''' </summary>
    Public flag_vert_cnt = 2
    ''' <summary>
    ''' For a horz side of type p, a Value with magnitude below this is flagged.
    ''' </summary>
    Public flag_horz_value = 20000
    ''' <summary>
    ''' Vert rows with a Value magnitude above this get the Value cell flagged.
    ''' </summary>
    Public flag_vert_value = 10000
    ''' <summary>
    ''' Seconds. A flaw starting within this distance of its track's start, or ending within it of
    ''' the track's end, has its track time cells flagged.
    ''' </summary>
    Public flag_track_boundary = 1

    ''' <summary>
    ''' Runs the whole scan for the files in Form1.ListBox1 and writes the reports. It resets all
    ''' detection state, sorts the names and checks that they still exist, then reads each file's
    ''' RIFF chunks while feeding data frames into the ring. It flushes the last 1000 held frames,
    ''' then writes one HTML section and grid rows per flaw type from the per-second tables,
    ''' followed by totals. A refusal or a cancel returns early through display_msgbox before any
    ''' report is opened; an exception is caught at the end and reported the same way.
    ''' </summary>
    Public Sub find_flaws()

        Dim asm As System.Reflection.Assembly
        Dim aname As System.Reflection.AssemblyName
        Dim vers As System.Version

        Dim svrfile_html As IO.StreamWriter
        Dim svrfile_grid As IO.StreamWriter


        ' Running byte count over all files, used for the progress bar and the cancel check.
        Dim fe As Long
        Dim j As Long
        ' Index of the last second holding audio; the report loops run over seconds 0 to t_end.
        Dim t_end As Long
        ' Number of report rows written over all four flaw types; 0 produces the no-flaws output.
        Dim found_good As Integer
        Dim header As String
        Dim i As Long
        Dim fn_max As Integer
        Dim fn_cnt As Integer
        Dim d As Long
        Dim wave_header_chunk_length As Long
        Dim c As Byte
        Dim sample_rate As Long
        Dim riff_id As String
        Dim global_first_sec As String
        Dim global_first_sec_rem As String
        Dim first_sec As String
        Dim first_sec_rem As String
        Dim track_left As Long
        Dim track_right As Long
        ' Flag per grid cell from flag_row_cells: 0 none, 1 flag, 2 stronger flag.
        Dim col_flag() As Integer
        Dim col As Long
        Dim temp_val As String
        Dim run_time As String
        Dim grid_filename As String
        Dim grid_pathname As String

        ' Track index that heads the current row, chosen from the left and right tracks.
        Dim d_last As Long

        Dim riff_byte() As Byte
        Dim fb_byte() As Byte

        ' 0 until the ring holds 1000 frames; detection runs only after that.
        Dim first_after_full_reached As Long
        Dim last_sec As Long

        Dim significant_bits As Integer
        Dim compression_code As Integer
        Dim channels As Integer
        Dim flush_i As Long
        ' Totals per flaw type (0 drop, 1 clip, 2 horz, 3 vert) and column: 0 left frames, 1 left
        ' runs, 2 right frames, 3 right runs.
        Dim histo_tot(,) As Long

        Dim k As Long
        Dim fe_i As Long

        Dim w As Integer

        Try

            found_good = 0
            ReDim col_flag(table_last_2 + 4)

            global_first_sec = ""
            global_first_sec_rem = ""
            first_sec = ""
            first_sec_rem = ""

            sample_rate = 0
            last_sample_rate = 0

            ' Start time kept as text for the report's Potential Flaws line.
            run_time = Now
            fe = 0

            ReDim histo_tot(3, 3)

            For k = 0 To 3
                For w = 0 To 3
                    histo_tot(k, w) = 0
                Next w
            Next k


            If Form1.ListBox1.Items.Count = 0 Then
                display_msgbox("no files selected")
                Exit Sub
            End If

            ' riff_byte is filled at indexes 8 to 11 to mirror the file offsets of the WAVE tag;
            ' fb_byte needs 4 bytes for the sample-rate and frame conversions.
            ReDim riff_byte(16)
            ReDim fb_byte(10)

            fbcur = 0 'this is placed at the first free byte in the circular array
            ' Clears the rings so the differences of the first frames are taken against zeros
            ' rather than against audio left from an earlier run.
            For j = 0 To fbmax
                fbleft(j) = 0
                fbright(j) = 0
                fbleft_v(j) = 0
                fbright_v(j) = 0
                fbleft_a(j) = 0
                fbright_a(j) = 0
                fbleft_j(j) = 0
                fbright_j(j) = 0
            Next j
            fb_i = 0
            fb_i_last = 0
            first_after_full_reached = 0
            fb_i_last = 0

            ' One slot per listed file in each per-file array.
            fn_max = Form1.ListBox1.Items.Count
            ReDim fn(fn_max - 1)
            ReDim flen(fn_max - 1)


            ReDim data_start(fn_max - 1)
            ReDim fn_short(fn_max - 1)
            ReDim data_chunk_length(fn_max - 1)

            Form1.ProgressBar1.Value = 0
            Application.DoEvents()


            flen_tot = 0
            For fn_cnt = 0 To Form1.ListBox1.Items.Count - 1
                fn(fn_cnt) = Form1.ListBox1.Items(fn_cnt).ToString

                data_start(fn_cnt) = 0
                data_chunk_length(fn_cnt) = 0
            Next

            ' Sorting with the default string comparison sets the track order. Files are read, and
            ' their start frames assigned, in sorted name order rather than list order, and every
            ' per-file array follows the sorted fn.
            Array.Sort(Of String)(fn)


            For fn_cnt = 0 To Form1.ListBox1.Items.Count - 1
                ' Existence is checked before any reading so a missing file stops the run early;
                ' FileLen needs the file to be present.
                fn_short(fn_cnt) = file_shorten(fn(fn_cnt))

                If My.Computer.FileSystem.FileExists(fn(fn_cnt)) = False Then
                    display_msgbox("file no longer exists at this location: " & fn(fn_cnt))
                    Exit Sub
                End If
                flen(fn_cnt) = FileLen(fn(fn_cnt))
                flen_tot = flen_tot + flen(fn_cnt)
            Next

            ' The per-second tables get indexes 0 to last_sec. CLng rounds to the nearest integer,
            ' so 10,600,000 total bytes gives 82.8125 and then 83.
            last_sec = CLng(flen_tot / 128000.0)
            ' Each table is recreated for this run and zeroed, and the run counters below start at
            ' zero, so no run continues from a previous scan.
            ReDim sec_drop_tbl_first_left(last_sec)
            ReDim sec_drop_tbl_first_right(last_sec)
            ReDim sec_drop_tbl_cnt_left(last_sec)
            ReDim sec_drop_tbl_cnt_right(last_sec)
            ReDim sec_drop_tbl_occ_left(last_sec)
            ReDim sec_drop_tbl_occ_right(last_sec)
            For i = 0 To last_sec
                sec_drop_tbl_first_left(i) = 0
                sec_drop_tbl_first_right(i) = 0
                sec_drop_tbl_cnt_left(i) = 0
                sec_drop_tbl_cnt_right(i) = 0
                sec_drop_tbl_occ_left(i) = 0
                sec_drop_tbl_occ_right(i) = 0
            Next
            drop_right_j = 0
            drop_left_j = 0
            left_drop_cnt = 0
            right_drop_cnt = 0

            ReDim sec_clip_tbl_first_left(last_sec)
            ReDim sec_clip_tbl_first_right(last_sec)
            ReDim sec_clip_tbl_cnt_left(last_sec)
            ReDim sec_clip_tbl_cnt_right(last_sec)
            ReDim sec_clip_tbl_occ_left(last_sec)
            ReDim sec_clip_tbl_occ_right(last_sec)
            For i = 0 To last_sec
                sec_clip_tbl_first_left(i) = 0
                sec_clip_tbl_first_right(i) = 0
                sec_clip_tbl_cnt_left(i) = 0
                sec_clip_tbl_cnt_right(i) = 0
                sec_clip_tbl_occ_left(i) = 0
                sec_clip_tbl_occ_right(i) = 0
            Next
            clip_right_j = 0
            clip_left_j = 0
            left_clip_cnt = 0
            right_clip_cnt = 0

            ReDim sec_horz_tbl_first_left(last_sec)
            ReDim sec_horz_tbl_first_right(last_sec)
            ReDim sec_horz_tbl_cnt_left(last_sec)
            ReDim sec_horz_tbl_cnt_right(last_sec)
            ReDim sec_horz_tbl_occ_left(last_sec)
            ReDim sec_horz_tbl_occ_right(last_sec)
            ReDim sec_horz_tbl_type_left(last_sec)
            ReDim sec_horz_tbl_type_right(last_sec)
            ReDim sec_horz_tbl_max_left(last_sec)
            ReDim sec_horz_tbl_max_right(last_sec)
            For i = 0 To last_sec
                sec_horz_tbl_first_left(i) = 0
                sec_horz_tbl_first_right(i) = 0
                sec_horz_tbl_cnt_left(i) = 0
                sec_horz_tbl_cnt_right(i) = 0
                sec_horz_tbl_occ_left(i) = 0
                sec_horz_tbl_occ_right(i) = 0
                sec_horz_tbl_type_left(i) = ""
                sec_horz_tbl_type_right(i) = ""
                sec_horz_tbl_max_left(i) = 0
                sec_horz_tbl_max_right(i) = 0
            Next
            horz_right_j = 0
            horz_left_j = 0
            left_horz_cnt = 0
            right_horz_cnt = 0
            left_last_horz_matched_sample = 0
            right_last_horz_matched_sample = 0


            ReDim sec_vert_tbl_first_left(last_sec)
            ReDim sec_vert_tbl_first_right(last_sec)
            ReDim sec_vert_tbl_cnt_left(last_sec)
            ReDim sec_vert_tbl_cnt_right(last_sec)
            ReDim sec_vert_tbl_occ_left(last_sec)
            ReDim sec_vert_tbl_occ_right(last_sec)
            ReDim sec_vert_tbl_max_left(last_sec)
            ReDim sec_vert_tbl_max_right(last_sec)
            For i = 0 To last_sec
                sec_vert_tbl_first_left(i) = 0
                sec_vert_tbl_first_right(i) = 0
                sec_vert_tbl_cnt_left(i) = 0
                sec_vert_tbl_cnt_right(i) = 0
                sec_vert_tbl_occ_left(i) = 0
                sec_vert_tbl_occ_right(i) = 0
                sec_vert_tbl_max_left(i) = 0
                sec_vert_tbl_max_right(i) = 0
            Next
            vert_right_j = 0
            vert_left_j = 0
            left_vert_cnt = 0
            right_vert_cnt = 0

            ' fb_i_last must be 0 while reading so the end guards stay off until the flush.
            fb_i_last = 0
            fb_i = 0

            ' Each file must end in a lowercase .wav (the comparison is case-sensitive), still
            ' exist, and start with a RIFF header whose form type is WAVE. Any fmt chunk must give
            ' 32000, 44100 or 48000 Hz, 16 bits, 2 channels and compression code 1, at the same
            ' rate as every other file.
            For fn_cnt = 0 To fn_max - 1

                '
                ' open the file, validate it is a wave file, and set up binary reader
                '
                If Mid(fn(fn_cnt), Len(fn(fn_cnt)) - 4 + 1, 4) <> ".wav" Then
                    display_msgbox("no wav selected: " & fn(fn_cnt))
                    Exit Sub
                End If

                If My.Computer.FileSystem.FileExists(fn(fn_cnt)) = False Then
                    display_msgbox("file no longer exists at this location: " & fn(fn_cnt))
                    Exit Sub
                End If

                ' Opened read-only with FileMode.Open, so a file that vanished since the existence
                ' check makes the constructor throw into the outer Catch.
                Dim fss As New System.IO.FileStream(fn(fn_cnt), System.IO.FileMode.Open, System.IO.FileAccess.Read)
                Dim brr As New System.IO.BinaryReader(fss)
                ' Closes the file on every way out of this block, the refusals below included.
                Using fss_closer As System.IO.FileStream = fss


                '
                ' read wav header
                '
                riff_id = ""
                wave_header_chunk_length = 0

                ' read_wav_header puts the first chunk ID in riff_id, and that ID must be
                ' RIFF.
                Call read_wav_header(brr, riff_id, wave_header_chunk_length)

                If riff_id <> "RIFF" Then
                    display_msgbox("bad RIFF: " & fn(fn_cnt))
                    Exit Sub
                End If

                ' The four bytes after the RIFF size are the form type; they land at riff_byte(8)
                ' to (11) to match their file offsets.
                For i = 8 To 11
                    riff_byte(i) = brr.ReadByte
                Next

                If byte_to_string(riff_byte, 8, 11) <> "WAVE" Then
                    display_msgbox("bad WAVE: " & fn(fn_cnt))
                    Exit Sub
                End If

                '
                ' walk through the chunks of the file
                '

                i = 12
                ' i is the file offset of the next chunk header: 12, after RIFF, the size and the
                ' form type. fe counts the same 12 bytes.
                fe = fe + 12

                ' Each pass reads one chunk header and consumes its whole body, so i always points
                ' at the next header; the loop ends once i passes the last byte.
                Do While i <= flen(fn_cnt) - 1


                    Call read_wav_header(brr, header, wave_header_chunk_length)
                    ' A length above the whole file size, or a negative one because the 4 bytes
                    ' were read as a signed Int32, cannot be a real chunk.
                    If wave_header_chunk_length > flen(fn_cnt) Or wave_header_chunk_length < 0 Then
                        display_msgbox("bad wav chunk length: " & fn(fn_cnt))
                        Exit Sub
                    End If

                    i = i + 8

                    Select Case header

                        ' fmt body layout: bytes 0-1 compression code, 2-3 channel count, 4-7
                        ' sample rate, 8-11 byte rate, 12-13 block align, 14-15 bits per sample,
                        ' all little-endian.
                        Case "fmt "

                            fb_byte(0) = brr.ReadByte
                            fb_byte(1) = brr.ReadByte
                            compression_code = BitConverter.ToInt16(fb_byte, 0)
                            fb_byte(0) = brr.ReadByte
                            fb_byte(1) = brr.ReadByte
                            channels = BitConverter.ToInt16(fb_byte, 0)

                            fb_byte(0) = brr.ReadByte
                            fb_byte(1) = brr.ReadByte
                            fb_byte(2) = brr.ReadByte
                            fb_byte(3) = brr.ReadByte
                            sample_rate = BitConverter.ToInt32(fb_byte, 0)
                            ' These seven reads all land in fb_byte(0). Bytes 8 to 13 are
                            ' discarded and only byte 14 remains, becoming the low byte of bits
                            ' per sample with byte 15 as the high byte.
                            fb_byte(0) = brr.ReadByte
                            fb_byte(0) = brr.ReadByte
                            fb_byte(0) = brr.ReadByte
                            fb_byte(0) = brr.ReadByte
                            fb_byte(0) = brr.ReadByte
                            fb_byte(0) = brr.ReadByte
                            fb_byte(0) = brr.ReadByte
                            fb_byte(1) = brr.ReadByte
                            significant_bits = BitConverter.ToInt16(fb_byte, 0)


                            ' The first fmt chunk fixes the rate for the whole run, since all
                            ' second indexes and times assume one rate.
                            If last_sample_rate = 0 Then
                                last_sample_rate = sample_rate
                            Else
                                If last_sample_rate <> sample_rate Then
                                    display_msgbox("change in sample rate on this file: " & fn(fn_cnt) & " digiflawfinder requires constant sample rate")
                                    Exit Sub
                                End If
                            End If

                            Select Case sample_rate

                                Case 32000, 44100, 48000

                                Case Else
                                    display_msgbox("sample rate on this file: " & fn(fn_cnt) & " is not 32k , 44k ,or 48k - digiflawfinder requires one of those sample rates")
                                    Exit Sub

                            End Select

                            If significant_bits <> 16 Then
                                display_msgbox("significant_bits on this file: " & fn(fn_cnt) & " is not 16 - digiflawfinder requires 16bit")
                                Exit Sub
                            End If

                            If channels <> 2 Then
                                display_msgbox("channels on this file: " & fn(fn_cnt) & " is not 2 - digiflawfinder requires 2 channels")
                                Exit Sub
                            End If

                            If compression_code <> 1 Then
                                display_msgbox("compression code on this file: " & fn(fn_cnt) & " is not 1 - digiflawfinder requires uncompressed pcm wavs")
                                Exit Sub
                            End If

                            ' Accounts for the 16 fields just read; any extra fmt bytes are
                            ' skipped below.
                            i = i + 16
                            fe = fe + 16

                            ' Skips fmt bytes beyond the first 16. Example: a length of 18 reads 2
                            ' more bytes and moves i 2 further; a length of 16 reads none.
                            For fe_i = 16 To wave_header_chunk_length - 1
                                i = i + 1
                                c = brr.ReadByte
                                fe = fe + 1
                            Next

                        Case "data"

                            ' if we get here we found the data chunk

                            ' prevents the program from failing if the length of the data chunk is invalid
                            If wave_header_chunk_length Mod 4 <> 0 Or i + wave_header_chunk_length - 1 > flen(fn_cnt) Then
                                display_msgbox("bad wav chunk length: " & fn(fn_cnt) & " -- try running shntool fix to try to make wav file fit wav standard")
                                Exit Sub

                            End If

                            ' Adds this chunk's frames, so a file with several data chunks sums
                            ' them. data_start is set at the first data chunk only, from the
                            ' frames of all earlier files: a first file of 441000 frames makes the
                            ' second file start at frame 441000.
                            data_chunk_length(fn_cnt) = CLng(data_chunk_length(fn_cnt) + wave_header_chunk_length / 4.0)
                            If data_start(fn_cnt) = 0 Then
                                data_start(fn_cnt) = CLng(fb_i / 4.0)
                            End If


                            '
                            ' process each sample directly
                            '
                            For fe_i = i To i + wave_header_chunk_length - 1 Step 4

                                ' Each frame is 4 bytes, with the left sample in bytes 0-1 and the
                                ' right in bytes 2-3, converted as Int16 below.
                                fb_byte(0) = brr.ReadByte
                                fb_byte(1) = brr.ReadByte
                                fb_byte(2) = brr.ReadByte
                                fb_byte(3) = brr.ReadByte
                                fe = fe + 4

                                ' Cancel and progress are checked once in every 100000 bytes
                                ' of fe, whatever header bytes came before the data. DoEvents
                                ' lets the form handle a cancel click.
                                If fe Mod 100000 < 4 Then


                                    ' A cancel closes the reader and returns without writing any
                                    ' report; the progress bar keeps its value.
                                    If cancel_find = -1 Then
                                        brr.Close()
                                        fss.Close()
                                        brr = Nothing
                                        fss = Nothing
                                        Exit Sub
                                    End If

                                    ' Percent of all file bytes; for example, fe 2,500,000 of
                                    ' flen_tot 10,000,000 shows 25.
                                    Form1.ProgressBar1.Value = CInt(100 * (fe / flen_tot))
                                    Application.DoEvents()
                                End If

                                ' Values are sign-extended Int16, so the raw rings hold -32768 to
                                ' 32767.
                                fbleft(fbcur) = BitConverter.ToInt16(fb_byte, 0)
                                fbright(fbcur) = BitConverter.ToInt16(fb_byte, 2)

                                ' Differences use the previous slot. At a file boundary that slot
                                ' holds the last frame of the previous file, so the stream is
                                ' treated as continuous across files.
                                fbleft_v(fbcur) = fbleft(fbcur) - fbleft(adjust_rolling_index(fbcur - 1))
                                fbright_v(fbcur) = fbright(fbcur) - fbright(adjust_rolling_index(fbcur - 1))
                                fbleft_a(fbcur) = fbleft_v(fbcur) - fbleft_v(adjust_rolling_index(fbcur - 1))
                                fbright_a(fbcur) = fbright_v(fbcur) - fbright_v(adjust_rolling_index(fbcur - 1))
                                fbleft_j(fbcur) = fbleft_a(fbcur) - fbleft_a(adjust_rolling_index(fbcur - 1))
                                fbright_j(fbcur) = fbright_a(fbcur) - fbright_a(adjust_rolling_index(fbcur - 1))

                                ' Detection starts on the frame after fbcur reaches 999, once 1000
                                ' frames are stored. The first tested frame is then global frame 0
                                ' at slot 0 (fbcur 1000 minus 1000), with fb_i at 4000.
                                If first_after_full_reached = 0 Then
                                    If fbcur = 999 Then
                                        first_after_full_reached = 1
                                    End If
                                Else
                                    ' Order matters: process_horzs reads the drop and clip
                                    ' counters as the two earlier calls left them for this same
                                    ' frame.
                                    Call process_drops()
                                    Call process_clips()
                                    Call process_horzs()
                                    Call process_verts()
                                End If

                                fb_i = fb_i + 4 'tracks the bytes of audio data processed so far
                                ' Advances and wraps, so slot 2000 is followed by slot 0.
                                fbcur = adjust_rolling_index(fbcur + 1)

                            Next fe_i

                            ' The loop variable ends one step past the chunk, so i lands on the
                            ' next header: i = 44 with length 8 visits 44 and 48 and leaves i at
                            ' 52.
                            i = fe_i

                        Case Else

                            ' Chunks other than fmt and data are read byte by byte and discarded;
                            ' i then moves past them the same way.
                            For fe_i = i To i + wave_header_chunk_length - 1
                                c = brr.ReadByte
                                fe = fe + 1
                            Next fe_i

                            i = fe_i

                    End Select

                Loop

                '
                ' clean up buffers for this file
                '
                brr.Close()
                fss.Close()

                brr = Nothing
                fss = Nothing
                End Using

                ' A file with no data chunk adds no frames and stops the run.
                If data_chunk_length(fn_cnt) = 0 Then
                    display_msgbox("could not find data chunk - not a standard wav file: " & fn(fn_cnt))
                    Exit Sub
                End If

                Form1.ProgressBar1.Value = CInt(100 * (fe / flen_tot))
                Application.DoEvents()

            Next fn_cnt
            ' Last audio byte offset. Example: 60 s at 44100 Hz is 2,646,000 frames, so fb_i =
            ' 10,584,000, fb_i_last = 10,583,999 and t_end = 10,583,999 \ 176,400 = 59, which
            ' covers seconds 0 to 59.
            fb_i_last = fb_i - 1

            '
            '======================
            ' end of extract stage
            '======================
            '

            t_end = fb_i_last \ (last_sample_rate * 4)
            first_after_full_reached = 2

            '
            ' flush the samples still held in the circular buffer
            '
            For flush_i = 1 To 1000
                ' Each pass tests one of the 1000 frames still held, as the main loop would. fb_i
                ' keeps advancing so sample_byte keeps tracking the tested frame, while the slots
                ' ahead of it now hold older audio.
                Call process_drops()
                Call process_clips()
                Call process_horzs()
                Call process_verts()

                fb_i = fb_i + 4
                ' Wraps from 2000 to 0, the same sequence that adjust_rolling_index(fbcur + 1)
                ' gives.
                If fbcur = fbmax - 1 Then
                    fbcur = 0
                Else
                    fbcur = fbcur + 1
                End If
            Next flush_i

            ' Cuts the name out of Form1.Text by skipping "DigiFlawFinder: " (16 characters) and
            ' dropping the last 14 characters of the title. Directory separators and spaces are
            ' then replaced so the result forms a single file name.
            grid_filename = Mid(Form1.Text, Len(file_root) + 3, Len(Form1.Text) - Len(file_root) - 16)

            grid_filename = Replace(grid_filename, IO.Path.DirectorySeparatorChar, "_")
            grid_filename = Replace(grid_filename, " ", "_")
            ' make_directory also changes the process's current directory to
            ' Documents\DigiFlawFinder.
            make_directory("html")
            make_directory("grid")
            ' Reports go to Documents\DigiFlawFinder\grid\<name>.txt and ...\html\<name>.html;
            ' CreateText replaces an existing file of the same name.
            grid_pathname = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & file_root & "\grid\" & grid_filename & ".txt"
            file_html = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & file_root & "\html\" & grid_filename & ".html"

            svrfile_html = System.IO.File.CreateText(file_html)
            svrfile_grid = System.IO.File.CreateText(grid_pathname)

            ' The <BR> in the title is a line break on the page and becomes " - " in the window
            ' title.
            html_write_heading(svrfile_html, file_root & " for " & g_html_br & grid_filename)

            svrfile_html.WriteLine(g_html_center_on & "Potential Flaws " & run_time & g_html_center_off)

            ' Clears every cell format so the heading rows written next use plain width cells.
            For k = 0 To 4
                For w = 0 To g_html_table_width_max
                    g_html_table_fmt(k, w) = ""
                Next w
            Next k

            ' Column counts: 4 for a track heading, 18 for a flaw row, 4 for a section title, 7
            ' for totals.
            g_html_table_last(1) = 4
            g_html_table_last(2) = table_last_2 'defined near top of file and must be set correctly to number of columns that will be displayed
            g_html_table_last(3) = 4
            g_html_table_last(4) = 7
            '
            ' ============
            ' table 1 init
            ' ============
            '
            g_html_table_heading(1, 1) = "Track Time"

            ' Track heading columns: label, minutes and seconds of the track length, its fraction,
            ' and the full file path.
            g_html_table_width(1, 1) = "18"
            g_html_table_width(1, 2) = "6"
            g_html_table_width(1, 3) = "6"
            g_html_table_width(1, 4) = "70"

            '
            ' ============
            ' table 2 init
            ' ============
            '

            g_html_table_heading(2, 1) = "Flaw"
            ' Columns 2 to 9 describe the left channel, 11 to 18 the right, and column 10 is an
            ' empty separator. GSec and GFrac give the run start in the whole stream as MMM:SS and
            ' its fraction; TSec and TFrac give the start within the track.
            g_html_table_heading(2, 2) = "GSec"
            g_html_table_heading(2, 3) = "GFrac"
            g_html_table_heading(2, 4) = "TSec"
            g_html_table_heading(2, 5) = "TFrac"
            g_html_table_heading(2, 6) = "n"
            g_html_table_heading(2, 7) = "Len"
            g_html_table_heading(2, 8) = "Occ"
            g_html_table_heading(2, 9) = "Value"
            g_html_table_heading(2, 10) = ""

            g_html_table_heading(2, 11) = "GSec"
            g_html_table_heading(2, 12) = "GFrac"
            g_html_table_heading(2, 13) = "TSec"
            g_html_table_heading(2, 14) = "TFrac"
            g_html_table_heading(2, 15) = "n"
            g_html_table_heading(2, 16) = "Len"
            g_html_table_heading(2, 17) = "Occ"
            g_html_table_heading(2, 18) = "Value"

            ' Widths are percents; both halves use the same widths.
            g_html_table_width(2, 1) = "5"
            g_html_table_width(2, 2) = "7"
            g_html_table_width(2, 3) = "6"
            g_html_table_width(2, 4) = "7"
            g_html_table_width(2, 5) = "6"
            g_html_table_width(2, 6) = "3"
            g_html_table_width(2, 7) = "7"
            g_html_table_width(2, 8) = "4"
            g_html_table_width(2, 9) = "7"
            g_html_table_width(2, 10) = "1"

            g_html_table_width(2, 11) = "7"
            g_html_table_width(2, 12) = "6"
            g_html_table_width(2, 13) = "7"
            g_html_table_width(2, 14) = "6"
            g_html_table_width(2, 15) = "3"
            g_html_table_width(2, 16) = "7"
            g_html_table_width(2, 17) = "4"
            g_html_table_width(2, 18) = "7"

            '
            ' ============
            ' table 3 init
            ' ============
            '
            g_html_table_heading(3, 1) = ""
            ' Table 3 is the section title row; its first heading is replaced by DROP, CLIP, HORZ
            ' or VERT before each section.
            g_html_table_heading(3, 2) = "Left"
            g_html_table_heading(3, 3) = ""
            g_html_table_heading(3, 4) = "Right"


            g_html_table_width(3, 1) = "7"
            g_html_table_width(3, 2) = "45"
            g_html_table_width(3, 3) = "1"
            g_html_table_width(3, 4) = "47"

            '
            ' ============
            ' table 4 init
            ' ============
            '
            g_html_table_heading(4, 1) = "Totals"
            ' Totals columns: run lengths in seconds and run counts per side, then both sides
            ' together.
            g_html_table_heading(4, 2) = "Left Len"
            g_html_table_heading(4, 3) = "Left Occ"
            g_html_table_heading(4, 4) = "Right Len"
            g_html_table_heading(4, 5) = "Right Occ"
            g_html_table_heading(4, 6) = "Total Len"
            g_html_table_heading(4, 7) = "Total Occ"

            g_html_table_width(4, 1) = "10"
            g_html_table_width(4, 2) = "20"
            g_html_table_width(4, 3) = "10"
            g_html_table_width(4, 4) = "20"
            g_html_table_width(4, 5) = "10"
            g_html_table_width(4, 6) = "20"
            g_html_table_width(4, 7) = "10"

            '
            ' ------------------
            ' headings for drops
            ' ------------------
            '

            g_html_table_heading(3, 1) = "DROP"
            ' Writes the section title row, then the flaw column headings; each call starts a
            ' table of its own.
            html_write_table_row_fmt(svrfile_html, -1, 3)

            html_write_table_row_fmt(svrfile_html, -1, 2)
            ' -1 matches no track, so the first row with a flaw always writes a track heading.
            d = -1
            track_left = 0
            track_right = 0
            ' One row per second that has a drop on either side, in second order. Seconds with
            ' none are skipped but still add to the totals below.
            For i = 0 To t_end
                If sec_drop_tbl_cnt_left(i) > 0 Or sec_drop_tbl_cnt_right(i) > 0 Then

                    found_good = found_good + 1

                    '
                    ' init table 2 for this row
                    '

                    g_html_table(2, 1) = "drop"

                    ' Resets every cell of the row to a plain right-aligned cell so flags from the
                    ' previous row do not carry over.
                    For j = 0 To g_html_table_width_max
                        g_html_table_fmt(2, j) = "<td align=right width=" & g_html_table_width(2, j) & g_html_add_width_end
                    Next

                    ' fmt_time_filename_parse also sets track_left to the track index of the
                    ' run's first position.
                    If sec_drop_tbl_cnt_left(i) > 0 Then
                        ' Splits the start frame into stream time and track time, each as MMM:SS
                        ' plus a fraction.
                        fmt_time_filename_parse(sec_drop_tbl_first_left(i),
                                                fn,
                                                data_start,
                                                fn_max,
                                                data_chunk_length,
                                                track_left,
                                                global_first_sec,
                                                global_first_sec_rem,
                                                first_sec,
                                                first_sec_rem)

                        g_html_table(2, 2) = global_first_sec
                        g_html_table(2, 3) = global_first_sec_rem
                        g_html_table(2, 4) = first_sec
                        g_html_table(2, 5) = first_sec_rem
                        g_html_table(2, 6) = ""
                        ' Frames converted to seconds: 441 frames at 44100 Hz print as .01000,
                        ' since # omits a zero integer part.
                        g_html_table(2, 7) = Format((sec_drop_tbl_cnt_left(i) / last_sample_rate), "#.00000")
                        ' Runs begun in this second; the Value column of drops stays empty.
                        g_html_table(2, 8) = Format(sec_drop_tbl_occ_left(i), "#")
                        g_html_table(2, 9) = ""
                    Else
                        ' No left drop in this second, so the left half stays blank.
                        g_html_table(2, 2) = ""
                        g_html_table(2, 3) = ""
                        g_html_table(2, 4) = ""
                        g_html_table(2, 5) = ""
                        g_html_table(2, 6) = ""
                        g_html_table(2, 7) = ""
                        g_html_table(2, 8) = ""
                        g_html_table(2, 9) = ""
                    End If

                    ' Column 10 is the separator and stays empty.
                    g_html_table(2, 10) = ""
                    If sec_drop_tbl_cnt_right(i) > 0 Then
                        fmt_time_filename_parse(sec_drop_tbl_first_right(i),
                                                fn,
                                                data_start,
                                                fn_max,
                                                data_chunk_length,
                                                track_right,
                                                global_first_sec,
                                                global_first_sec_rem,
                                                first_sec,
                                                first_sec_rem)
                        g_html_table(2, 11) = global_first_sec
                        g_html_table(2, 12) = global_first_sec_rem
                        g_html_table(2, 13) = first_sec
                        g_html_table(2, 14) = first_sec_rem
                        g_html_table(2, 15) = ""
                        g_html_table(2, 16) = Format((sec_drop_tbl_cnt_right(i) / last_sample_rate), "#.00000")
                        g_html_table(2, 17) = Format(sec_drop_tbl_occ_right(i), "#")
                        g_html_table(2, 18) = ""
                    Else
                        g_html_table(2, 11) = ""
                        g_html_table(2, 12) = ""
                        g_html_table(2, 13) = ""
                        g_html_table(2, 14) = ""
                        g_html_table(2, 15) = ""
                        g_html_table(2, 16) = ""
                        g_html_table(2, 17) = ""
                        g_html_table(2, 18) = ""
                    End If
                    ' Chooses the track this row is listed under: the only side present, or the
                    ' earlier of the two tracks. When both sides are present but in different
                    ' tracks, an n goes into the n column of the side in the later track. Example:
                    ' a left run in track 2 and a right run in track 1 lists the row under track 1
                    ' and marks column 6.
                    If sec_drop_tbl_cnt_left(i) = 0 Then
                        d_last = track_right
                    Else
                        If sec_drop_tbl_cnt_right(i) = 0 Then
                            d_last = track_left
                        Else
                            If track_left > track_right Then
                                d_last = track_right
                                g_html_table(2, 6) = "n"
                            Else
                                d_last = track_left
                                If track_left < track_right Then
                                    g_html_table(2, 15) = "n"
                                End If
                            End If
                        End If
                    End If

                    ' On a change of track, closes the open table, writes the track heading as its
                    ' own table, then opens a fresh bordered table for the following rows.
                    If d_last <> d Then
                        d = d_last
                        g_html_table_heading(1, 4) = fn(d)
                        temp_val = fmt_time(data_chunk_length(d))
                        ' fmt_time gives MMM:SS.SSSS, so the first 6 characters are MMM:SS and the
                        ' rest is the fraction: "003:25.1234" splits into "003:25" and ".1234".
                        g_html_table_heading(1, 2) = Mid(temp_val, 1, 6)
                        g_html_table_heading(1, 3) = Mid(temp_val, 7, Len(temp_val) - 6)
                        svrfile_html.WriteLine(g_html_end_table)
                        html_write_table_row_fmt(svrfile_html, -1, 1)
                        svrfile_html.WriteLine(g_html_end_table)
                        svrfile_html.WriteLine(g_html_start_table)
                    End If


                    ' Grid-only fields: the row's track short name and length, the first file's
                    ' short name and the total length; they follow column 18 in the tab file.
                    g_html_table(2, 19) = fn_short(d)
                    g_html_table(2, 20) = fmt_time(data_chunk_length(d))
                    g_html_table(2, 21) = fn_short(0)
                    g_html_table(2, 22) = fmt_time(CLng(fb_i_last / 4))

                    Call flag_row_cells(g_html_table, col_flag)
                    ' Index k of col_flag marks HTML column k+1 below 10 and k+2 from 10 up. For
                    ' the indexes flag_row_cells sets (0, 3, 4, 6, 8, 11, 12, 14, 16), this
                    ' reaches the same field that grid cell k shows.
                    For j = 0 To table_last_2 - 1
                        If j < 10 Then
                            col = j + 1
                        Else
                            col = j + 2
                        End If

                        ' 1 and 2 select the two flag backgrounds; 0 leaves the plain cell.
                        Select Case col_flag(j)

                            Case 1
                                g_html_table_fmt(2, col) = "<td align=right bgcolor=#CCFFFF width=" & g_html_table_width(2, col) & g_html_add_width_end

                            Case 2
                                g_html_table_fmt(2, col) = "<td align=right bgcolor=#93FFC9 width=" & g_html_table_width(2, col) & g_html_add_width_end

                        End Select


                    Next j

                    ' Writes columns 1 to 18 of table 2 as one HTML row.
                    Call html_write_table_row_fmt(svrfile_html, 0, 2)

                    ' Writes columns 1 to 22 of the same row, tab-separated, to the grid file.
                    Call write_table_row_to_tab_file(svrfile_grid, 2)


                End If


                ' Totals take in every second from 0 to t_end, whether or not a row was written.
                histo_tot(0, 0) = histo_tot(0, 0) + sec_drop_tbl_cnt_left(i)
                histo_tot(0, 1) = histo_tot(0, 1) + sec_drop_tbl_occ_left(i)
                histo_tot(0, 2) = histo_tot(0, 2) + sec_drop_tbl_cnt_right(i)
                histo_tot(0, 3) = histo_tot(0, 3) + sec_drop_tbl_occ_right(i)

            Next

            ' Closes the last open table of the section.
            svrfile_html.WriteLine(g_html_end_table)
            svrfile_html.WriteLine(g_html_p)

            '
            ' ------------------
            ' headings for clips
            ' ------------------
            '
            g_html_table_heading(3, 1) = "CLIP"
            ' Same layout as the drop section. Clips also highlight Len when the frame count
            ' exceeds flag_clip_cnt, before flag_row_cells adds its own flags.
            html_write_table_row_fmt(svrfile_html, -1, 3)


            html_write_table_row_fmt(svrfile_html, -1, 2)
            d = -1
            track_left = 0
            track_right = 0
            For i = 0 To t_end
                If sec_clip_tbl_cnt_left(i) > 0 Or sec_clip_tbl_cnt_right(i) > 0 Then

                    found_good = found_good + 1

                    '
                    ' init table 2 for this row
                    '

                    g_html_table(2, 1) = "clip"

                    For j = 0 To g_html_table_width_max
                        g_html_table_fmt(2, j) = "<td align=right width=" & g_html_table_width(2, j) & g_html_add_width_end
                    Next

                    If sec_clip_tbl_cnt_left(i) > 0 Then
                        fmt_time_filename_parse(sec_clip_tbl_first_left(i),
                                                fn,
                                                data_start,
                                                fn_max,
                                                data_chunk_length,
                                                track_left,
                                                global_first_sec,
                                                global_first_sec_rem,
                                                first_sec,
                                                first_sec_rem)

                        g_html_table(2, 2) = global_first_sec
                        g_html_table(2, 3) = global_first_sec_rem
                        g_html_table(2, 4) = first_sec
                        g_html_table(2, 5) = first_sec_rem
                        g_html_table(2, 6) = ""
                        g_html_table(2, 7) = Format((sec_clip_tbl_cnt_left(i) / last_sample_rate), "#.00000")
                        g_html_table(2, 8) = Format(sec_clip_tbl_occ_left(i), "#")
                        g_html_table(2, 9) = ""

                        If sec_clip_tbl_cnt_left(i) > flag_clip_cnt Then
                            g_html_table_fmt(2, 7) = "<td align=right bgcolor=#CCFFFF width=" & g_html_table_width(2, 7) & g_html_add_width_end
                        End If
                    Else
                        g_html_table(2, 2) = ""
                        g_html_table(2, 3) = ""
                        g_html_table(2, 4) = ""
                        g_html_table(2, 5) = ""
                        g_html_table(2, 6) = ""
                        g_html_table(2, 7) = ""
                        g_html_table(2, 8) = ""
                        g_html_table(2, 9) = ""
                    End If

                    g_html_table(2, 10) = ""
                    If sec_clip_tbl_cnt_right(i) > 0 Then
                        fmt_time_filename_parse(sec_clip_tbl_first_right(i),
                                                fn,
                                                data_start,
                                                fn_max,
                                                data_chunk_length,
                                                track_right,
                                                global_first_sec,
                                                global_first_sec_rem,
                                                first_sec,
                                                first_sec_rem)
                        g_html_table(2, 11) = global_first_sec
                        g_html_table(2, 12) = global_first_sec_rem
                        g_html_table(2, 13) = first_sec
                        g_html_table(2, 14) = first_sec_rem
                        g_html_table(2, 15) = ""
                        g_html_table(2, 16) = Format((sec_clip_tbl_cnt_right(i) / last_sample_rate), "#.00000")
                        g_html_table(2, 17) = Format(sec_clip_tbl_occ_right(i), "#")
                        g_html_table(2, 18) = ""
                        If sec_clip_tbl_cnt_right(i) > flag_clip_cnt Then
                            ' The right Len cell uses column 7's width string, which has the same
                            ' value as column 16's.
                            g_html_table_fmt(2, 16) = "<td align=right bgcolor=#CCFFFF width=" & g_html_table_width(2, 7) & g_html_add_width_end
                        End If
                    Else
                        g_html_table(2, 11) = ""
                        g_html_table(2, 12) = ""
                        g_html_table(2, 13) = ""
                        g_html_table(2, 14) = ""
                        g_html_table(2, 15) = ""
                        g_html_table(2, 16) = ""
                        g_html_table(2, 17) = ""
                        g_html_table(2, 18) = ""
                    End If
                    If sec_clip_tbl_cnt_left(i) = 0 Then
                        d_last = track_right
                    Else
                        If sec_clip_tbl_cnt_right(i) = 0 Then
                            d_last = track_left

                        Else
                            If track_left > track_right Then
                                d_last = track_right
                                g_html_table(2, 6) = "n"

                            Else
                                d_last = track_left
                                If track_left < track_right Then
                                    g_html_table(2, 15) = "n"
                                End If
                            End If
                        End If
                    End If

                    If d_last <> d Then
                        d = d_last
                        g_html_table_heading(1, 4) = fn(d)
                        temp_val = fmt_time(data_chunk_length(d))
                        g_html_table_heading(1, 2) = Mid(temp_val, 1, 6)
                        g_html_table_heading(1, 3) = Mid(temp_val, 7, Len(temp_val) - 6)
                        svrfile_html.WriteLine(g_html_end_table)
                        html_write_table_row_fmt(svrfile_html, -1, 1)
                        svrfile_html.WriteLine(g_html_end_table)
                        svrfile_html.WriteLine(g_html_start_table)
                    End If


                    g_html_table(2, 19) = fn_short(d)
                    g_html_table(2, 20) = fmt_time(data_chunk_length(d))
                    g_html_table(2, 21) = fn_short(0)
                    g_html_table(2, 22) = fmt_time(CLng(fb_i_last / 4))


                    Call flag_row_cells(g_html_table, col_flag)
                    For j = 0 To table_last_2 - 1
                        If j < 10 Then
                            col = j + 1
                        Else
                            col = j + 2
                        End If

                        Select Case col_flag(j)

                            Case 1
                                g_html_table_fmt(2, col) = "<td align=right bgcolor=#CCFFFF width=" & g_html_table_width(2, col) & g_html_add_width_end

                            Case 2
                                g_html_table_fmt(2, col) = "<td align=right bgcolor=#93FFC9 width=" & g_html_table_width(2, col) & g_html_add_width_end

                        End Select


                    Next j

                    Call html_write_table_row_fmt(svrfile_html, 0, 2)

                    Call write_table_row_to_tab_file(svrfile_grid, 2)


                End If


                histo_tot(1, 0) = histo_tot(1, 0) + sec_clip_tbl_cnt_left(i)
                histo_tot(1, 1) = histo_tot(1, 1) + sec_clip_tbl_occ_left(i)
                histo_tot(1, 2) = histo_tot(1, 2) + sec_clip_tbl_cnt_right(i)
                histo_tot(1, 3) = histo_tot(1, 3) + sec_clip_tbl_occ_right(i)

            Next

            svrfile_html.WriteLine(g_html_end_table)
            svrfile_html.WriteLine(g_html_p)

            '
            ' ------------------
            ' headings for horzs
            ' ------------------
            '
            g_html_table_heading(3, 1) = "HORZ"
            html_write_table_row_fmt(svrfile_html, -1, 3)

            html_write_table_row_fmt(svrfile_html, -1, 2)
            d = -1
            track_left = 0
            track_right = 0
            For i = 0 To t_end
                If sec_horz_tbl_cnt_left(i) > 0 Or sec_horz_tbl_cnt_right(i) > 0 Then

                    found_good = found_good + 1

                    '
                    ' init table 2 for this row
                    '


                    For j = 0 To g_html_table_width_max
                        g_html_table_fmt(2, j) = "<td align=right width=" & g_html_table_width(2, j) & g_html_add_width_end
                    Next

                    ' The type cell joins both sides' letters, for example p- for a left p with no
                    ' right letter, or d-m; flag_row_cells branches on this text.
                    g_html_table(2, 1) = sec_horz_tbl_type_left(i) & "-" & sec_horz_tbl_type_right(i)

                    If sec_horz_tbl_cnt_left(i) > 0 Then
                        fmt_time_filename_parse(sec_horz_tbl_first_left(i),
                                                fn,
                                                data_start,
                                                fn_max,
                                                data_chunk_length,
                                                track_left,
                                                global_first_sec,
                                                global_first_sec_rem,
                                                first_sec,
                                                first_sec_rem)

                        g_html_table(2, 2) = global_first_sec
                        g_html_table(2, 3) = global_first_sec_rem
                        g_html_table(2, 4) = first_sec
                        g_html_table(2, 5) = first_sec_rem
                        g_html_table(2, 6) = ""
                        g_html_table(2, 7) = Format((sec_horz_tbl_cnt_left(i) / last_sample_rate), "#.00000")
                        g_html_table(2, 8) = Format(sec_horz_tbl_occ_left(i), "#")
                        ' Value is the sample with the largest magnitude among this second's run
                        ' starts, shown with its sign.
                        g_html_table(2, 9) = Format(sec_horz_tbl_max_left(i), "#0")

                        If sec_horz_tbl_cnt_left(i) > flag_horz_cnt Then
                            g_html_table_fmt(2, 7) = "<td align=right bgcolor=#CCFFFF width=" & g_html_table_width(2, 7) & g_html_add_width_end
                        End If
                    Else
                        g_html_table(2, 2) = ""
                        g_html_table(2, 3) = ""
                        g_html_table(2, 4) = ""
                        g_html_table(2, 5) = ""
                        g_html_table(2, 6) = ""
                        g_html_table(2, 7) = ""
                        g_html_table(2, 8) = ""
                        g_html_table(2, 9) = ""
                    End If

                    g_html_table(2, 10) = ""
                    If sec_horz_tbl_cnt_right(i) > 0 Then
                        fmt_time_filename_parse(sec_horz_tbl_first_right(i),
                                                fn,
                                                data_start,
                                                fn_max,
                                                data_chunk_length,
                                                track_right,
                                                global_first_sec,
                                                global_first_sec_rem,
                                                first_sec,
                                                first_sec_rem)
                        g_html_table(2, 11) = global_first_sec
                        g_html_table(2, 12) = global_first_sec_rem
                        g_html_table(2, 13) = first_sec
                        g_html_table(2, 14) = first_sec_rem
                        g_html_table(2, 15) = ""
                        g_html_table(2, 16) = Format((sec_horz_tbl_cnt_right(i) / last_sample_rate), "#.00000")
                        g_html_table(2, 17) = Format(sec_horz_tbl_occ_right(i), "#")
                        g_html_table(2, 18) = Format(sec_horz_tbl_max_right(i), "#0")
                        If sec_horz_tbl_cnt_right(i) > flag_horz_cnt Then
                            g_html_table_fmt(2, 16) = "<td align=right bgcolor=#CCFFFF width=" & g_html_table_width(2, 7) & g_html_add_width_end
                        End If
                    Else
                        g_html_table(2, 11) = ""
                        g_html_table(2, 12) = ""
                        g_html_table(2, 13) = ""
                        g_html_table(2, 14) = ""
                        g_html_table(2, 15) = ""
                        g_html_table(2, 16) = ""
                        g_html_table(2, 17) = ""
                        g_html_table(2, 18) = ""
                    End If

                    If sec_horz_tbl_cnt_left(i) = 0 Then
                        d_last = track_right
                    Else
                        If sec_horz_tbl_cnt_right(i) = 0 Then
                            d_last = track_left
                        Else
                            If track_left > track_right Then
                                d_last = track_right
                                g_html_table(2, 6) = "n"
                            Else
                                d_last = track_left
                                If track_left < track_right Then
                                    g_html_table(2, 15) = "n"
                                End If
                            End If
                        End If
                    End If

                    If d_last <> d Then
                        d = d_last
                        g_html_table_heading(1, 4) = fn(d)
                        temp_val = fmt_time(data_chunk_length(d))
                        g_html_table_heading(1, 2) = Mid(temp_val, 1, 6)
                        g_html_table_heading(1, 3) = Mid(temp_val, 7, Len(temp_val) - 6)
                        svrfile_html.WriteLine(g_html_end_table)
                        html_write_table_row_fmt(svrfile_html, -1, 1)
                        svrfile_html.WriteLine(g_html_end_table)
                        svrfile_html.WriteLine(g_html_start_table)
                    End If


                    g_html_table(2, 19) = fn_short(d)
                    g_html_table(2, 20) = fmt_time(data_chunk_length(d))
                    g_html_table(2, 21) = fn_short(0)
                    g_html_table(2, 22) = fmt_time(CLng(fb_i_last / 4))


                    Call flag_row_cells(g_html_table, col_flag)
                    For j = 0 To table_last_2 - 1
                        If j < 10 Then
                            col = j + 1
                        Else
                            col = j + 2
                        End If

                        Select Case col_flag(j)

                            Case 1
                                g_html_table_fmt(2, col) = "<td align=right bgcolor=#CCFFFF width=" & g_html_table_width(2, col) & g_html_add_width_end

                            Case 2
                                g_html_table_fmt(2, col) = "<td align=right bgcolor=#93FFC9 width=" & g_html_table_width(2, col) & g_html_add_width_end

                        End Select

                    Next j

                    Call html_write_table_row_fmt(svrfile_html, 0, 2)

                    Call write_table_row_to_tab_file(svrfile_grid, 2)

                End If

                histo_tot(2, 0) = histo_tot(2, 0) + sec_horz_tbl_cnt_left(i)
                histo_tot(2, 1) = histo_tot(2, 1) + sec_horz_tbl_occ_left(i)
                histo_tot(2, 2) = histo_tot(2, 2) + sec_horz_tbl_cnt_right(i)
                histo_tot(2, 3) = histo_tot(2, 3) + sec_horz_tbl_occ_right(i)

            Next

            svrfile_html.WriteLine(g_html_end_table)
            svrfile_html.WriteLine(g_html_p)

            svrfile_html.WriteLine(g_html_end_table)
            svrfile_html.WriteLine(g_html_p)

            '
            ' ------------------
            ' headings for verts
            ' ------------------
            '
            g_html_table_heading(3, 1) = "VERT"
            ' Vert rows follow the same layout; their Value is the third difference with the
            ' largest magnitude among that second's spikes.
            html_write_table_row_fmt(svrfile_html, -1, 3)

            html_write_table_row_fmt(svrfile_html, -1, 2)
            d = -1
            track_left = 0
            track_right = 0
            For i = 0 To t_end
                If sec_vert_tbl_cnt_left(i) > 0 Or sec_vert_tbl_cnt_right(i) > 0 Then

                    found_good = found_good + 1

                    '
                    ' init table 2 for this row
                    '

                    g_html_table(2, 1) = "vert"

                    For j = 0 To g_html_table_width_max
                        g_html_table_fmt(2, j) = "<td align=right width=" & g_html_table_width(2, j) & g_html_add_width_end
                    Next

                    If sec_vert_tbl_cnt_left(i) > 0 Then
                        fmt_time_filename_parse(sec_vert_tbl_first_left(i),
                                                fn,
                                                data_start,
                                                fn_max,
                                                data_chunk_length,
                                                track_left,
                                                global_first_sec,
                                                global_first_sec_rem,
                                                first_sec,
                                                first_sec_rem)

                        g_html_table(2, 2) = global_first_sec
                        g_html_table(2, 3) = global_first_sec_rem
                        g_html_table(2, 4) = first_sec
                        g_html_table(2, 5) = first_sec_rem
                        g_html_table(2, 6) = ""
                        g_html_table(2, 7) = Format((sec_vert_tbl_cnt_left(i) / last_sample_rate), "#.00000")
                        g_html_table(2, 8) = Format(sec_vert_tbl_occ_left(i), "#")
                        g_html_table(2, 9) = Format(sec_vert_tbl_max_left(i), "#0")

                        ' Each spike adds exactly one frame to cnt, so with the default of 2 the
                        ' Len cell is highlighted from three spikes in a second on.
                        If sec_vert_tbl_cnt_left(i) > flag_vert_cnt Then
                            g_html_table_fmt(2, 7) = "<td align=right bgcolor=#CCFFFF width=" & g_html_table_width(2, 7) & g_html_add_width_end
                        End If
                    Else
                        g_html_table(2, 2) = ""
                        g_html_table(2, 3) = ""
                        g_html_table(2, 4) = ""
                        g_html_table(2, 5) = ""
                        g_html_table(2, 6) = ""
                        g_html_table(2, 7) = ""
                        g_html_table(2, 8) = ""
                        g_html_table(2, 9) = ""
                    End If

                    g_html_table(2, 10) = ""
                    If sec_vert_tbl_cnt_right(i) > 0 Then
                        fmt_time_filename_parse(sec_vert_tbl_first_right(i),
                                                fn,
                                                data_start,
                                                fn_max,
                                                data_chunk_length,
                                                track_right,
                                                global_first_sec,
                                                global_first_sec_rem,
                                                first_sec,
                                                first_sec_rem)
                        g_html_table(2, 11) = global_first_sec
                        g_html_table(2, 12) = global_first_sec_rem
                        g_html_table(2, 13) = first_sec
                        g_html_table(2, 14) = first_sec_rem
                        g_html_table(2, 15) = ""
                        g_html_table(2, 16) = Format((sec_vert_tbl_cnt_right(i) / last_sample_rate), "#.00000")
                        g_html_table(2, 17) = Format(sec_vert_tbl_occ_right(i), "#")
                        g_html_table(2, 18) = Format(sec_vert_tbl_max_right(i), "#0")
                        If sec_vert_tbl_cnt_right(i) > flag_vert_cnt Then
                            g_html_table_fmt(2, 16) = "<td align=right bgcolor=#CCFFFF width=" & g_html_table_width(2, 7) & g_html_add_width_end
                        End If
                    Else
                        g_html_table(2, 11) = ""
                        g_html_table(2, 12) = ""
                        g_html_table(2, 13) = ""
                        g_html_table(2, 14) = ""
                        g_html_table(2, 15) = ""
                        g_html_table(2, 16) = ""
                        g_html_table(2, 17) = ""
                        g_html_table(2, 18) = ""
                    End If
                    If sec_vert_tbl_cnt_left(i) = 0 Then
                        d_last = track_right
                    Else
                        If sec_vert_tbl_cnt_right(i) = 0 Then
                            d_last = track_left
                        Else
                            If track_left > track_right Then
                                d_last = track_right
                                g_html_table(2, 6) = "n"
                            Else
                                d_last = track_left
                                If track_left < track_right Then
                                    g_html_table(2, 15) = "n"
                                End If
                            End If
                        End If
                    End If

                    If d_last <> d Then
                        d = d_last
                        g_html_table_heading(1, 4) = fn(d)
                        temp_val = fmt_time(data_chunk_length(d))
                        g_html_table_heading(1, 2) = Mid(temp_val, 1, 6)
                        g_html_table_heading(1, 3) = Mid(temp_val, 7, Len(temp_val) - 6)
                        svrfile_html.WriteLine(g_html_end_table)
                        html_write_table_row_fmt(svrfile_html, -1, 1)
                        svrfile_html.WriteLine(g_html_end_table)
                        svrfile_html.WriteLine(g_html_start_table)
                    End If

                    g_html_table(2, 19) = fn_short(d)
                    g_html_table(2, 20) = fmt_time(data_chunk_length(d))
                    g_html_table(2, 21) = fn_short(0)
                    g_html_table(2, 22) = fmt_time(CLng(fb_i_last / 4))

                    Call flag_row_cells(g_html_table, col_flag)
                    For j = 0 To table_last_2 - 1
                        If j < 10 Then
                            col = j + 1
                        Else
                            col = j + 2
                        End If

                        Select Case col_flag(j)

                            Case 1
                                g_html_table_fmt(2, col) = "<td align=right bgcolor=#CCFFFF width=" & g_html_table_width(2, col) & g_html_add_width_end

                            Case 2
                                g_html_table_fmt(2, col) = "<td align=right bgcolor=#93FFC9 width=" & g_html_table_width(2, col) & g_html_add_width_end

                        End Select

                    Next j

                    Call html_write_table_row_fmt(svrfile_html, 0, 2)

                    Call write_table_row_to_tab_file(svrfile_grid, 2)


                End If

                histo_tot(3, 0) = histo_tot(3, 0) + sec_vert_tbl_cnt_left(i)
                histo_tot(3, 1) = histo_tot(3, 1) + sec_vert_tbl_occ_left(i)
                histo_tot(3, 2) = histo_tot(3, 2) + sec_vert_tbl_cnt_right(i)
                histo_tot(3, 3) = histo_tot(3, 3) + sec_vert_tbl_occ_right(i)

            Next

            svrfile_html.WriteLine(g_html_end_table)
            svrfile_html.WriteLine(g_html_p)

            ' With no rows at all, the HTML gets a notice and the grid file gets one line: the
            ' current table 2 columns 1 to 18, "no flaws found", the last file's length, the first
            ' file's short name and the total length. Fields 21 and 22 of that line set Form2's
            ' title in load_grid_from_file.
            If found_good = 0 Then

                svrfile_html.WriteLine("<BR>No Flaws Found")
                temp_val = g_html_table(2, 1)
                For i = 2 To g_html_table_last(2)
                    temp_val = temp_val & tab_char & g_html_table(2, i)
                Next
                temp_val = temp_val & tab_char & "no flaws found"
                temp_val = temp_val & tab_char & fmt_time(data_chunk_length(fn_max - 1))
                temp_val = temp_val & tab_char & fn_short(0)
                temp_val = temp_val & tab_char & fmt_time(CLng(fb_i_last / 4))

                svrfile_grid.WriteLine(temp_val)

            Else
                svrfile_html.WriteLine(g_html_p)
                ' Totals cells are right-aligned at table 4 widths; the heading row below does not
                ' use these formats.
                For j = 0 To g_html_table_width_max
                    g_html_table_fmt(4, j) = "<td align=right width=" & g_html_table_width(4, j) & g_html_add_width_end
                Next j
                html_write_table_row_fmt(svrfile_html, -1, 4)
                For k = 0 To 3
                    Select Case k

                        Case 0
                            g_html_table(4, 1) = "DROP"
                        Case 1
                            g_html_table(4, 1) = "CLIP"
                        Case 2
                            g_html_table(4, 1) = "HORZ"
                        Case 3
                            g_html_table(4, 1) = "VERT"
                    End Select

                    ' Columns 2 to 5 take histo_tot columns 0 to 3. Run counts print with #, which
                    ' gives an empty cell for 0 that the row writer turns into a blank.
                    For w = 0 To 3
                        Select Case w
                            Case 0, 2
                                ' lengths are shown in seconds with 5 decimal places
                                g_html_table(4, w + 2) = Format((histo_tot(k, w) / last_sample_rate), "#.00000")
                            Case Else
                                g_html_table(4, w + 2) = Format(histo_tot(k, w), "#")
                        End Select

                    Next w
                    ' Both sides added: 882 left and 441 right frames at 44100 Hz give .03000.
                    g_html_table(4, 6) = Format(((histo_tot(k, 0) + histo_tot(k, 2)) / last_sample_rate), "#.00000")
                    g_html_table(4, 7) = Format((histo_tot(k, 1) + histo_tot(k, 3)), "#")
                    html_write_table_row_fmt(svrfile_html, 0, 4)

                Next


                svrfile_html.WriteLine(g_html_end_table)
            End If


            ' Version of the entry assembly, printed at the foot of the report.
            asm = System.Reflection.Assembly.GetEntryAssembly()
            aname = asm.GetName()
            vers = aname.Version
            svrfile_html.WriteLine(g_html_p)
            ' Uses WriteLine's format overload: {0} takes the assembly name and {1} the version
            ' text with the closing center tag appended.
            svrfile_html.WriteLine(g_html_center_on & "Application {0}, Version {1}", aname.Name, vers.ToString & g_html_center_off)

            svrfile_html.WriteLine(g_html_center_on & "completed: " & Now & g_html_center_off)

            ' Both files are closed before the HTML is opened and the grid file is read back.
            svrfile_html.Close()
            svrfile_grid.Close()

            ' -1 in the autoshowhtml setting opens the report with its associated program.
            If My.Settings.autoshowhtml = -1 Then Process.Start(file_html)
            Form1.ProgressBar1.Value = 100

            ' The grid is filled from the file just written, so Form2 shows exactly what the tab
            ' file holds.
            Call load_grid_from_file(grid_pathname)

            If My.Settings.autoshowgrid = -1 Then
                Form2.Show()
                Form2.Activate()
            End If

        Catch ex As Exception
            ' Any exception during scanning or writing ends the run with this message.
            display_msgbox("error in find flaw process: " & ex.Message)

        End Try

    End Sub


    '==============
    'end find flaws
    '==============

    Function byte_to_string(ByRef fb() As Byte, i_start As Integer, i_stop As Integer) As String

        ' Builds a string from fb(i_start) to fb(i_stop) inclusive, one character per byte through
        ' Chr; used for 4-byte chunk IDs such as RIFF and WAVE.
        Dim fe_i As Integer
        Dim result As String = ""
        '
        ' fe_i is index into string not file
        '
        For fe_i = i_start To i_stop
            result = result & Chr(fb(fe_i))
        Next fe_i
        byte_to_string = result

    End Function
    ''' <summary>
    ''' Divides by last_sample_rate, so a rate must already have been read. Example: 2,650,000
    ''' frames at 44100 Hz is 60.0907 s, giving 001:00.0907. tm is a Single, which carries about
    ''' seven significant digits.
    ''' </summary>
    Function fmt_time(t As Long) As String
        '
        ' formats a sample count as MMM:SS.SSSS
        '

        Dim tm As Single
        Dim mi As Integer

        tm = t / last_sample_rate

        mi = Fix(tm) \ 60

        fmt_time = Format(mi, "000") & ":" & Format(tm - (60 * mi), "00.0000")

    End Function
    ''' <summary>
    ''' Formats a global frame as stream time, the short name of its track, the time within that
    ''' track and the track's length. Example: 2,650,000 in a track starting at frame 2,209,000
    ''' gives "001:00.0907 t02.wav 000:10.0000 / " and then the track length. fn_cnt is the number
    ''' of tracks, and data_start must be ascending, as find_flaws builds it.
    ''' </summary>
    Function fmt_time_filename(ByVal t As Long,
                               ByVal fn_short() As String,
                               ByVal data_start() As Long,
                               ByVal fn_cnt As Long,
                               ByVal data_chunk_length() As Long) As String


        Dim fn_con_i As Long

        fmt_time_filename = fmt_time(t)


        fn_con_i = 0

        ' Advances while t is at or past a track's start and stops at the last track; the step
        ' back below then gives the last track starting at or before t. Example: with starts 0,
        ' 1000 and 5000, t = 3000 stops at index 2 and steps back to 1, while t = 6000 stays at 2.
        Do Until fn_con_i = fn_cnt - 1 Or t < data_start(fn_con_i)
            fn_con_i = fn_con_i + 1
        Loop

        If t < data_start(fn_con_i) Then
            fn_con_i = fn_con_i - 1
        End If


        fmt_time_filename = fmt_time(t) & " " & fn_short(fn_con_i) & " " & fmt_time(t - data_start(fn_con_i)) & _
                            " / " & fmt_time(data_chunk_length(fn_con_i))

    End Function
    ''' <summary>
    ''' Uses the same track search as fmt_time_filename but returns the pieces separately: stream
    ''' time and track time, each split into MMM:SS and fraction, and the track index in fn_i, which
    ''' find_flaws uses to choose a row's track heading.
    ''' </summary>
    Sub fmt_time_filename_parse(ByVal t As Long,
                                ByVal fn() As String,
                                ByVal data_start() As Long,
                                ByVal fn_cnt As Long,
                                ByVal data_chunk_length() As Long,
                                ByRef fn_i As Long,
                                ByRef global_first_sec As String,
                                ByRef global_first_sec_rem As String,
                                ByRef first_sec As String,
                                ByRef first_sec_rem As String)


        Dim fn_con_i As Long
        Dim s As String

        s = fmt_time(t)
        global_first_sec = Mid(s, 1, 6)
        global_first_sec_rem = Mid(s, 7, Len(s) - 6)

        fn_con_i = 0

        Do Until fn_con_i = fn_cnt - 1 Or t < data_start(fn_con_i)
            fn_con_i = fn_con_i + 1
        Loop

        If t < data_start(fn_con_i) Then
            fn_con_i = fn_con_i - 1
        End If

        fn_i = fn_con_i

        s = fmt_time(t - data_start(fn_con_i))
        first_sec = Mid(s, 1, 6)
        first_sec_rem = Mid(s, 7, Len(s) - 6)

    End Sub

    ''' <summary>
    ''' Returns the text after the last directory separator, or the whole name when there is none.
    ''' Example: "C:\a\b.wav" gives "b.wav".
    ''' </summary>
    Function file_shorten(fn As String) As String


        Dim ppos As Integer

        ' InStrRev returns 0 when there is no separator, so Mid then starts at 1.
        ppos = InStrRev(fn, IO.Path.DirectorySeparatorChar)

        file_shorten = Mid(fn, ppos + 1, Len(fn) - ppos)

    End Function
    ''' <summary>
    ''' Keeps the last three path parts: "C:\music\album\disc1\t01.wav" gives "album\disc1\t01.wav".
    ''' Shorter paths lose only the part before the first directory separator, so "C:\a\x.wav"
    ''' gives "a\x.wav".
    ''' </summary>
    Function file_shorten_1(fn As String) As String


        Dim ppos As Integer
        Dim ppos_1 As Integer
        Dim ppos_2 As Integer


        ppos = InStrRev(fn, IO.Path.DirectorySeparatorChar)

        Try
            ' InStrRev throws for a start position of 0, which happens when the last separator is
            ' the first character; the Try then leaves ppos_1 at 0.
            ppos_1 = InStrRev(fn, IO.Path.DirectorySeparatorChar, ppos - 1)
        Catch ex As Exception

        End Try

        If ppos_1 > 0 Then
            Try
                ppos_2 = InStrRev(fn, IO.Path.DirectorySeparatorChar, ppos_1 - 1)
            Catch ex As Exception

            End Try

        End If

        ' Falls back to two parts when no third separator is found, and to one part when not even
        ' a second is found.
        If ppos_2 = 0 Then
            ppos_2 = ppos_1
        End If

        If ppos_2 = 0 Then
            ppos_2 = ppos
        End If

        file_shorten_1 = Mid(fn, ppos_2 + 1, Len(fn) - ppos_2)

    End Function
    ''' <summary>
    ''' Reads one 8-byte chunk header: a 4-character ID from bytes 0 to 3 and the body length from
    ''' bytes 4 to 7 through BitConverter.ToInt32. r is typed Object, so ReadByte is called
    ''' late-bound; the reader's position moves on by 8 bytes.
    ''' </summary>
    Private Sub read_wav_header(ByRef r As Object, ByRef header As String, ByRef chunk_length As Long)

        Dim i As Integer
        Dim fb_byte(7) As Byte

        For i = 0 To 7
            fb_byte(i) = r.ReadByte
        Next

        header = byte_to_string(fb_byte, 0, 3)

        chunk_length = BitConverter.ToInt32(fb_byte, 4)

    End Sub
    ''' <summary>
    ''' Counts runs of exact zero samples in the frame under test, per channel. A run is recorded
    ''' when its 8th consecutive zero arrives: the run's first frame and its second are computed,
    ''' occ rises by 1 and cnt by 8. Each later zero adds 1 to that same second, and any nonzero
    ''' sample closes the run.
    ''' </summary>
    Sub process_drops()
        Dim left_sample As Long
        Dim right_sample As Long
        Dim sample_loc As Long
        Dim sample_byte As Long

        ' The frame 1000 slots behind the newest; sample_byte / 4 is its global frame index.
        sample_loc = adjust_rolling_index(fbcur - 1000)
        sample_byte = fb_i - 4000

        left_sample = fbleft(sample_loc)
        right_sample = fbright(sample_loc)


        If left_sample = 0 Then
            left_drop_cnt = left_drop_cnt + 1
            ' Example at 44100 Hz: zeros at frames 44095 to 44102 are recorded when frame 44102
            ' arrives, as a run starting at 44102 - 8 + 1 = 44095 in second 0, even though the run
            ' ends in second 1.
            If left_drop_cnt >= drop_repeat_sensitivity Then
                If left_drop_cnt = drop_repeat_sensitivity Then
                    drop_left_j = CLng(sample_byte / 4.0 - drop_repeat_sensitivity + 1.0) \ last_sample_rate

                    ' Only the first run of a second sets that second's first frame.
                    If sec_drop_tbl_occ_left(drop_left_j) = 0 Then
                        sec_drop_tbl_first_left(drop_left_j) = CLng(sample_byte / 4.0 - drop_repeat_sensitivity + 1.0)
                    End If

                    sec_drop_tbl_occ_left(drop_left_j) = sec_drop_tbl_occ_left(drop_left_j) + 1
                    sec_drop_tbl_cnt_left(drop_left_j) = sec_drop_tbl_cnt_left(drop_left_j) + drop_repeat_sensitivity

                Else
                    sec_drop_tbl_cnt_left(drop_left_j) = sec_drop_tbl_cnt_left(drop_left_j) + 1

                End If

            End If
        Else
            left_drop_cnt = 0
        End If


        If right_sample = 0 Then
            right_drop_cnt = right_drop_cnt + 1
            If right_drop_cnt >= drop_repeat_sensitivity Then
                If right_drop_cnt = drop_repeat_sensitivity Then
                    drop_right_j = CLng(sample_byte / 4.0 - drop_repeat_sensitivity + 1.0) \ last_sample_rate

                    If sec_drop_tbl_occ_right(drop_right_j) = 0 Then
                        sec_drop_tbl_first_right(drop_right_j) = CLng(sample_byte / 4.0 - drop_repeat_sensitivity + 1.0)
                    End If

                    sec_drop_tbl_occ_right(drop_right_j) = sec_drop_tbl_occ_right(drop_right_j) + 1
                    sec_drop_tbl_cnt_right(drop_right_j) = sec_drop_tbl_cnt_right(drop_right_j) + drop_repeat_sensitivity

                Else
                    sec_drop_tbl_cnt_right(drop_right_j) = sec_drop_tbl_cnt_right(drop_right_j) + 1

                End If

            End If
        Else
            right_drop_cnt = 0
        End If

    End Sub
    ''' <summary>
    ''' Uses the same run counting as process_drops, for samples at full scale (-32768 or 32767) and
    ''' a minimum run of 2 frames. Frame 0 and, during the flush, the last three frames of the
    ''' stream are not tested.
    ''' </summary>
    Sub process_clips()

        Dim sample_loc As Long
        Dim sample_byte As Long
        Dim left_sample As Long
        Dim right_sample As Long

        sample_loc = adjust_rolling_index(fbcur - 1000)
        sample_byte = fb_i - 4000

        If sample_byte < 4 Then
            Exit Sub
        End If

        ' Example: 100,000 frames make fb_i_last 399,999, so byte offsets above 399,987 (frames
        ' 99,997 to 99,999) are skipped.
        If fb_i_last > 0 And sample_byte > fb_i_last - 12 Then
            Exit Sub
        End If

        left_sample = fbleft(sample_loc)
        right_sample = fbright(sample_loc)

        If left_sample <= -32768 Or left_sample >= 32767 Then
            left_clip_cnt = left_clip_cnt + 1
            If left_clip_cnt >= clip_repeat_sensitivity Then
                If left_clip_cnt = clip_repeat_sensitivity Then
                    ' A run of 2 starts one frame before the current one: full-scale frames 88199
                    ' and 88200 at 44100 Hz start at 88199, in second 1.
                    clip_left_j = CLng(sample_byte / 4.0 - clip_repeat_sensitivity + 1.0) \ last_sample_rate

                    If sec_clip_tbl_occ_left(clip_left_j) = 0 Then
                        sec_clip_tbl_first_left(clip_left_j) = CLng(sample_byte / 4.0 - clip_repeat_sensitivity + 1.0)
                    End If

                    sec_clip_tbl_occ_left(clip_left_j) = sec_clip_tbl_occ_left(clip_left_j) + 1
                    sec_clip_tbl_cnt_left(clip_left_j) = sec_clip_tbl_cnt_left(clip_left_j) + clip_repeat_sensitivity


                Else
                    sec_clip_tbl_cnt_left(clip_left_j) = sec_clip_tbl_cnt_left(clip_left_j) + 1

                End If

            End If
        Else
            left_clip_cnt = 0
        End If


        If right_sample <= -32768 Or right_sample >= 32767 Then
            right_clip_cnt = right_clip_cnt + 1
            If right_clip_cnt >= clip_repeat_sensitivity Then
                If right_clip_cnt = clip_repeat_sensitivity Then
                    clip_right_j = CLng(sample_byte / 4.0 - clip_repeat_sensitivity + 1.0) \ last_sample_rate

                    If sec_clip_tbl_occ_right(clip_right_j) = 0 Then
                        sec_clip_tbl_first_right(clip_right_j) = CLng(sample_byte / 4.0 - clip_repeat_sensitivity + 1.0)
                    End If

                    sec_clip_tbl_occ_right(clip_right_j) = sec_clip_tbl_occ_right(clip_right_j) + 1
                    sec_clip_tbl_cnt_right(clip_right_j) = sec_clip_tbl_cnt_right(clip_right_j) + clip_repeat_sensitivity

                Else
                    sec_clip_tbl_cnt_right(clip_right_j) = sec_clip_tbl_cnt_right(clip_right_j) + 1

                End If

            End If
        Else
            right_clip_cnt = 0
        End If


    End Sub
    ''' <summary>
    ''' Detects flat stretches: the frame under test matches when every one of the preceding
    ''' window_len samples lies within a tolerance of it. Up to six passes widen the window and the
    ''' tolerance by amplitude group, and the first pass that matches sets the window. The first
    ''' match of a run records an occurrence of window_len frames and classifies it; each later
    ''' consecutive match adds one frame. Left and right run through identical code with separate
    ''' state.
    ''' </summary>
    Sub process_horzs()
        '
        ' process each sample for potential horzs
        '

        Dim left_sample As Long
        Dim right_sample As Long
        Dim sample_loc As Long
        Dim sample_byte As Long


        Dim horz_value(10) As Long
        Dim horz_entered_value(10) As Long
        Dim horzs_last_window(10) As Long
        Dim more_window As Long
        Dim k1 As Long
        Dim j As Long
        Dim i0 As Long
        Dim int_test As Long
        Dim j2 As Long
        Dim window_len As Long
        Dim y_i As Long
        Dim tolerance As Long
        Dim temp_sample As Long

        Dim s As Long

        Dim sample_index As Long


        '
        ' following defines how far a sample may deviate from the detected value
        ' for each group defined by max amplitude
        '
        horz_value(0) = 1
        horz_value(1) = 2
        horz_value(2) = 3
        horz_value(3) = 4
        horz_value(4) = 5
        horz_value(5) = 7
        horz_value(6) = 8
        horz_value(7) = 20
        horz_value(8) = 50
        horz_value(9) = 200
        '
        ' define what core maximum amplitude is for each group
        '
        horz_entered_value(0) = 500
        horz_entered_value(1) = 1000
        horz_entered_value(2) = 2000
        horz_entered_value(3) = 4000
        horz_entered_value(4) = 6000
        horz_entered_value(5) = 12000
        horz_entered_value(6) = 20000
        horz_entered_value(7) = 25000
        horz_entered_value(8) = 30000
        horz_entered_value(9) = 40000

        '
        ' window length for each group
        '
        horzs_last_window(0) = 20
        horzs_last_window(1) = 20
        horzs_last_window(2) = 20
        horzs_last_window(3) = 20
        horzs_last_window(4) = 15
        horzs_last_window(5) = 15
        horzs_last_window(6) = 15
        horzs_last_window(7) = 15
        horzs_last_window(8) = 10
        horzs_last_window(9) = 7

        sample_loc = adjust_rolling_index(fbcur - 1000)
        sample_byte = fb_i - 4000
        ' Global frame index of the frame under test, compared with the last matched frame to
        ' space out runs.
        sample_index = CLng(sample_byte / 4.0)

        ' j is still 0 at these two guards, so both use group 0's window of 20. Frames 0 to 18 are
        ' skipped, and during the flush so are frames whose offset lies within 84 bytes of
        ' fb_i_last.
        If sample_byte < 4 * (horzs_last_window(j) - 1) Then
            Exit Sub
        End If

        If fb_i_last > 0 And sample_byte > fb_i_last - (4 * (horzs_last_window(j) + 1)) Then
            Exit Sub
        End If

        left_sample = fbleft(sample_loc)

        right_sample = fbright(sample_loc)

        '
        ' search horz_entered_value until appropriate value found
        '
        j = 0
        ' Picks the first group whose level exceeds |sample|. Example: 3000 passes 500, 1000 and
        ' 2000 and stops at group 3 (4000). 16-bit magnitudes never reach 40000, so j ends at 9 at
        ' most.
        Do Until j = 10 Or horz_entered_value(j) > Math.Abs(left_sample)
            j = j + 1
        Loop

        ' y_i is 1 while a pass is still matching, 0 once a pass fails or is blocked, and -1 after
        ' a pass matched; passes j2 = 0 to 5 are tried and the loop stops at the first match.
        y_i = 1
        j2 = 0
        Do Until y_i = -1 Or j2 > 5

            i0 = 1
            y_i = 1
            ' Passes 1 to 5 use a window of horzs_last_window(j) * j2 * j2, capped at 1000, and a
            ' tolerance of horz_value(j) * j2. Example for group 3 (window 20, step 4): windows
            ' 20, 80, 180, 320 and 500 with tolerances 4, 8, 12, 16 and 20.
            window_len = horzs_last_window(j) * j2 * j2


            If window_len > 1000 Then  'limits how much farther the horz can be from the detected horz
                window_len = 1000
            End If

            ' Pass 0 needs an exact repeat: 16 equal samples before a quiet frame (below 200) or 8
            ' before a louder one.
            If j2 = 0 Then
                If Math.Abs(left_sample) < 200 Then
                    tolerance = 0
                    window_len = 16
                Else
                    tolerance = 0
                    window_len = 8
                End If
            Else
                tolerance = horz_value(j) * j2

            End If

            ' Walks back one sample at a time, i0 = 1 to window_len, and stops at the first sample
            ' off by more than the tolerance. The spacing rule below applies with each pass's own
            ' window, so a wider pass also blocks a new run further from the last match.
            Do Until y_i = 0 Or i0 > window_len
                ' A new run may not begin within window_len samples of the last matched sample. This
                ' is tested on the first comparison of pass 0, and setting j2 to 5 makes the outer
                ' loop end after its increment with no match. Example: with the last match at
                ' sample 1000 and a loud sample, no new run can begin before sample 1008.
                If left_horz_cnt = 0 And left_last_horz_matched_sample + window_len > sample_index Then
                    y_i = 0
                    j2 = 5
                Else

                    temp_sample = fbleft(adjust_rolling_index(sample_loc - i0))

                    If Math.Abs(left_sample - temp_sample) > tolerance Then
                        y_i = 0
                    Else
                        i0 = i0 + 1
                    End If
                End If

            Loop
            If y_i = 1 Then
                y_i = -1
            End If
            j2 = j2 + 1
        Loop


        ' While this channel's drop or clip counter is nonzero, as the earlier calls left it for
        ' this frame, no horz is recorded.
        If left_drop_cnt > 0 Or left_clip_cnt > 0 Then
            y_i = 0
        End If

        ' A match becomes the new spacing reference and either starts a run or extends the open
        ' one.
        If y_i = -1 Then
            left_last_horz_matched_sample = sample_index

            left_horz_cnt = left_horz_cnt + 1
            If left_horz_cnt = 1 Then
                ' window_len still holds the window of the pass that matched, so the run is dated
                ' from the start of that window. Example: a match with a window of 80 at sample 50000
                ' starts at 49921.
                horz_left_j = CLng(sample_byte / 4.0 - window_len + 1.0) \ last_sample_rate

                '
                ' if sec_horz_tbl_occ... = 0 then this is 1st event for this tbl entry so set up first vals
                '
                If sec_horz_tbl_occ_left(horz_left_j) = 0 Then
                    sec_horz_tbl_first_left(horz_left_j) = CLng(sample_byte / 4.0 - window_len + 1.0)
                End If

                ' Keeps the sample with the larger magnitude, sign included, for the Value column.
                If Math.Abs(left_sample) > Math.Abs(sec_horz_tbl_max_left(horz_left_j)) Then
                    sec_horz_tbl_max_left(horz_left_j) = left_sample
                End If

                sec_horz_tbl_occ_left(horz_left_j) = sec_horz_tbl_occ_left(horz_left_j) + 1
                ' The run's first match counts its whole window, for example 80 frames for a
                ' pass-2 match in group 3.
                sec_horz_tbl_cnt_left(horz_left_j) = sec_horz_tbl_cnt_left(horz_left_j) + window_len
                '
                ' update sec_horz_tbl_type_left to set type of horz based on the samples around it
                '
                If left_sample >= -100 And left_sample <= 100 Then
                    ' Runs within ±100 mark d, which becomes m when the second already holds p or
                    ' m.
                    If sec_horz_tbl_type_left(horz_left_j) > "" And sec_horz_tbl_type_left(horz_left_j) <> "d" Then
                        sec_horz_tbl_type_left(horz_left_j) = "m"
                    Else
                        sec_horz_tbl_type_left(horz_left_j) = "d"

                    End If

                Else
                    If left_sample > 100 Then
                        ' For a positive level, looks back from just before the window, up to 50
                        ' samples, for one more than 10% lower (int_test = -1); a sample more than
                        ' 10% higher ends the search first. Example: at 5000, 4400 qualifies
                        ' (difference 600 > 500) and 5600 stops the search.
                        k1 = 0
                        int_test = 0
                        Do Until k1 >= 50 Or int_test = -1
                            more_window = adjust_rolling_index(sample_loc - window_len - k1)
                            If left_sample - fbleft(more_window) > left_sample * 0.1 Then
                                int_test = -1
                            ElseIf left_sample - fbleft(more_window) < left_sample * -0.1 Then
                                k1 = 50
                            End If
                            k1 = k1 + 1
                        Loop

                        ' Only then looks ahead, 1 to 90 samples past the tested frame, for a
                        ' sample more than 10% lower (s = -1), stopping early at one more than 10%
                        ' higher.
                        If int_test = -1 Then
                            k1 = 1
                            s = 0
                            Do Until k1 > 90 Or s = -1
                                more_window = adjust_rolling_index(sample_loc + k1)
                                If left_sample - fbleft(more_window) > left_sample * 0.1 Then
                                    s = -1
                                ElseIf left_sample - fbleft(more_window) < left_sample * -0.1 Then
                                    k1 = 90
                                End If
                                k1 = k1 + 1
                            Loop
                        End If

                    ElseIf left_sample < -100 Then
                        ' The negative case mirrors this. Multiplying by a negative level flips
                        ' the tests, so a qualifying sample is more than 10% closer to zero and a
                        ' stopping one more than 10% farther. Example: at -5000, -4400 qualifies
                        ' and -5600 stops the search.
                        k1 = 0
                        int_test = 0
                        Do Until k1 >= 50 Or int_test = -1
                            more_window = adjust_rolling_index(sample_loc - window_len - k1)
                            If left_sample - fbleft(more_window) < left_sample * 0.1 Then
                                int_test = -1
                            ElseIf left_sample - fbleft(more_window) > left_sample * -0.1 Then
                                k1 = 50
                            End If
                            k1 = k1 + 1
                        Loop

                        If int_test = -1 Then
                            k1 = 1
                            s = 0
                            Do Until k1 > 90 Or s = -1
                                more_window = adjust_rolling_index(sample_loc + k1)
                                If left_sample - fbleft(more_window) < left_sample * 0.1 Then
                                    s = -1
                                ElseIf left_sample - fbleft(more_window) > left_sample * -0.1 Then
                                    k1 = 90
                                End If
                                k1 = k1 + 1
                            Loop
                        End If

                    End If


                    ' A closer-to-zero sample on both sides marks p, which becomes m when the
                    ' second already holds d or m. When either side lacks one, the letter is left
                    ' as it was.
                    If int_test = -1 And s = -1 Then
                        If sec_horz_tbl_type_left(horz_left_j) > "" And sec_horz_tbl_type_left(horz_left_j) <> "p" Then
                            sec_horz_tbl_type_left(horz_left_j) = "m"
                        Else
                            sec_horz_tbl_type_left(horz_left_j) = "p"
                        End If
                    End If
                End If
            Else

                ' Each further consecutive match adds one frame to the second where the run began.
                sec_horz_tbl_cnt_left(horz_left_j) = sec_horz_tbl_cnt_left(horz_left_j) + 1
            End If
        Else
            ' A failed frame closes the run; the next run then obeys the spacing rule.
            left_horz_cnt = 0

        End If
        '
        ' ========================
        ' right channel processing
        ' ========================
        '
        '
        ' search horz_entered_value until appropriate value found
        '
        j = 0

        ' The right channel repeats the left logic with right-side state, starting the group
        ' search again at 0.
        Do Until j = 10 Or horz_entered_value(j) > Math.Abs(right_sample)
            j = j + 1
        Loop

        y_i = 1
        j2 = 0
        Do Until y_i = -1 Or j2 > 5

            i0 = 1
            y_i = 1
            window_len = horzs_last_window(j) * j2 * j2


            If window_len > 1000 Then  'limits how much farther the horz can be from the detected horz
                window_len = 1000
            End If

            If j2 = 0 Then
                If Math.Abs(right_sample) < 200 Then
                    tolerance = 0
                    window_len = 16
                Else
                    tolerance = 0
                    window_len = 8
                End If
            Else
                tolerance = horz_value(j) * j2

            End If

            Do Until y_i = 0 Or i0 > window_len

                If right_horz_cnt = 0 And right_last_horz_matched_sample + window_len > sample_index Then
                    y_i = 0
                    j2 = 5

                Else

                    temp_sample = fbright(adjust_rolling_index(sample_loc - i0))


                    If Math.Abs(right_sample - temp_sample) > tolerance Then
                        y_i = 0
                    Else
                        i0 = i0 + 1
                    End If
                End If

            Loop
            If y_i = 1 Then
                y_i = -1
            End If
            j2 = j2 + 1
        Loop

        If right_drop_cnt > 0 Or right_clip_cnt > 0 Then
            y_i = 0
        End If

        If y_i = -1 Then
            right_last_horz_matched_sample = sample_index

            right_horz_cnt = right_horz_cnt + 1
            If right_horz_cnt = 1 Then
                ' Same start-second rule as the left: a window of 20 matched at frame 44110 starts
                ' the run at 44091, in second 0.
                horz_right_j = CLng(sample_byte / 4.0 - window_len + 1.0) \ last_sample_rate

                '
                ' if sec_horz_tbl_occ... = 0 then this is 1st event for this tbl entry so set up first vals
                '
                If sec_horz_tbl_occ_right(horz_right_j) = 0 Then
                    sec_horz_tbl_first_right(horz_right_j) = CLng(sample_byte / 4.0 - window_len + 1.0)
                End If

                If Math.Abs(right_sample) > Math.Abs(sec_horz_tbl_max_right(horz_right_j)) Then
                    sec_horz_tbl_max_right(horz_right_j) = right_sample
                End If

                sec_horz_tbl_occ_right(horz_right_j) = sec_horz_tbl_occ_right(horz_right_j) + 1
                sec_horz_tbl_cnt_right(horz_right_j) = sec_horz_tbl_cnt_right(horz_right_j) + window_len

                If right_sample >= -100 And right_sample <= 100 Then
                    If sec_horz_tbl_type_right(horz_right_j) > "" And sec_horz_tbl_type_right(horz_right_j) <> "d" Then
                        sec_horz_tbl_type_right(horz_right_j) = "m"
                    Else
                        sec_horz_tbl_type_right(horz_right_j) = "d"

                    End If

                Else

                    If right_sample > 100 Then
                        k1 = 0
                        int_test = 0
                        Do Until k1 >= 50 Or int_test = -1
                            more_window = adjust_rolling_index(sample_loc - window_len - k1)
                            If right_sample - fbright(more_window) > right_sample * 0.1 Then
                                int_test = -1
                            ElseIf right_sample - fbright(more_window) < right_sample * -0.1 Then
                                k1 = 50
                            End If
                            k1 = k1 + 1
                        Loop

                        If int_test = -1 Then
                            k1 = 1
                            s = 0
                            Do Until k1 > 90 Or s = -1
                                more_window = adjust_rolling_index(sample_loc + k1)
                                If right_sample - fbright(more_window) > right_sample * 0.1 Then
                                    s = -1
                                ElseIf right_sample - fbright(more_window) < right_sample * -0.1 Then
                                    k1 = 90
                                End If
                                k1 = k1 + 1
                            Loop
                        End If

                    ElseIf right_sample < -100 Then
                        k1 = 0
                        int_test = 0
                        Do Until k1 >= 50 Or int_test = -1
                            more_window = adjust_rolling_index(sample_loc - window_len - k1)
                            If right_sample - fbright(more_window) < right_sample * 0.1 Then
                                int_test = -1
                            ElseIf right_sample - fbright(more_window) > right_sample * -0.1 Then
                                k1 = 50
                            End If
                            k1 = k1 + 1
                        Loop

                        If int_test = -1 Then
                            k1 = 1
                            s = 0
                            Do Until k1 > 90 Or s = -1
                                more_window = adjust_rolling_index(sample_loc + k1)
                                If right_sample - fbright(more_window) < right_sample * 0.1 Then
                                    s = -1
                                ElseIf right_sample - fbright(more_window) > right_sample * -0.1 Then
                                    k1 = 90
                                End If
                                k1 = k1 + 1
                            Loop
                        End If

                    End If


                    If int_test = -1 And s = -1 Then
                        If sec_horz_tbl_type_right(horz_right_j) > "" And sec_horz_tbl_type_right(horz_right_j) <> "p" Then
                            sec_horz_tbl_type_right(horz_right_j) = "m"
                        Else
                            sec_horz_tbl_type_right(horz_right_j) = "p"

                        End If

                    End If
                End If

            Else
                sec_horz_tbl_cnt_right(horz_right_j) = sec_horz_tbl_cnt_right(horz_right_j) + 1

            End If

        Else
            right_horz_cnt = 0

        End If

    End Sub
    ''' <summary>
    ''' Flags isolated spikes in the frame under test. A candidate needs large first, second and
    ''' third differences of one sign, with a first difference larger in magnitude than the next
    ''' frame's. Each of those three differences must then fall outside an envelope built from the
    ''' 10 frames before it, and again outside one built from the frames after it. Every qualifying
    ''' frame counts as its own occurrence.
    ''' </summary>
    Sub process_verts()

        Dim sample_byte As Long
        Dim sample_loc As Long

        Dim vert_max(3) As Long
        Dim vert_min(3) As Long
        Dim vert_range(3) As Long
        Dim vert_max_range(3) As Long
        Dim vert_min_range(3) As Long

        Dim hat As Long
        Dim back_k As Long

        Dim left_j As Long

        Dim is_vert As Long

        Dim right_j As Long
        Dim left_min_slope As Long
        Dim right_min_slope As Long
        ' Envelope width factor: each envelope extends 2.4 times the observed range beyond both
        ' its maximum and its minimum.
        Const mult As Double = 2.4

        sample_loc = adjust_rolling_index(fbcur - 1000)
        sample_byte = fb_i - 4000


        'this check is needed on certain occasions when processing multifile wav audio

        If sample_byte <= 0 Then
            Exit Sub
        End If

        ' During the flush, the last two frames (within 8 bytes of fb_i_last) are not tested.
        If fb_i_last > 0 And sample_byte > fb_i_last - 8 Then
            Exit Sub
        End If

        ' left_min_slope is the minimum slope and acceleration for a spike, scaled to the local
        ' level and never below 1000. Division binds before addition, so only the earlier sample is
        ' halved: levels of 10000 and 8000 give (10000 + 4000) * 0.3 = 4200.
        left_min_slope = CLng((Math.Abs(fbleft(sample_loc)) + Math.Abs(fbleft(adjust_rolling_index(sample_loc - 1))) / 2) * 0.3)

        If left_min_slope < 1000 Then
            left_min_slope = 1000
        End If

        right_min_slope = CLng((Math.Abs(fbright(sample_loc)) + Math.Abs(fbright(adjust_rolling_index(sample_loc - 1))) / 2) * 0.3)

        If right_min_slope < 1000 Then
            right_min_slope = 1000
        End If

        ' The test below needs |j| of at least 1000, with a and v at least left_min_slope (or
        ' right_min_slope) in the same direction and all three of one sign. v must also be larger in
        ' magnitude than the next sample's v, so only the steepest point of a jump qualifies.
        left_j = fbleft_j(sample_loc)
        right_j = fbright_j(sample_loc)


        '
        ' ------------------------------
        ' process first condition of vert
        ' ------------------------------
        '

        If ((left_j <= -1000 And fbleft_a(sample_loc) <= -left_min_slope And fbleft_v(sample_loc) <= -left_min_slope) Or _
            (left_j >= 1000 And fbleft_a(sample_loc) >= left_min_slope And fbleft_v(sample_loc) >= left_min_slope)) And _
            ((fbleft_v(sample_loc) > 0 And fbleft_a(sample_loc) > 0 And fbleft_j(sample_loc) > 0) Or _
            (fbleft_v(sample_loc) < 0 And fbleft_a(sample_loc) < 0 And fbleft_j(sample_loc) < 0)) And _
            ((fbleft_v(sample_loc) > 0 And fbleft_v(sample_loc) > fbleft_v(adjust_rolling_index(sample_loc + 1))) Or _
            (fbleft_v(sample_loc) < 0 And fbleft_v(sample_loc) < fbleft_v(adjust_rolling_index(sample_loc + 1)))) Then

            ' The extremes start beyond any reachable value: third differences of 16-bit samples
            ' stay within ±262,144, so the first sample seen replaces both.
            For hat = 0 To 3
                vert_max(hat) = -20000000
                vert_min(hat) = 20000000
                vert_range(hat) = 0
                vert_min_range(hat) = 0
                vert_max_range(hat) = 0
            Next hat
            is_vert = -1
            back_k = 1

            ' Collects the extremes of level and of each difference over the 10 frames before the
            ' candidate; none of those differences involves the candidate's own sample.
            Do
                If fbleft(adjust_rolling_index(sample_loc - back_k)) > vert_max(0) Then
                    vert_max(0) = fbleft(adjust_rolling_index(sample_loc - back_k))
                End If
                If fbleft(adjust_rolling_index(sample_loc - back_k)) < vert_min(0) Then
                    vert_min(0) = fbleft(adjust_rolling_index(sample_loc - back_k))
                End If

                If fbleft_v(adjust_rolling_index(sample_loc - back_k)) > vert_max(1) Then
                    vert_max(1) = fbleft_v(adjust_rolling_index(sample_loc - back_k))
                End If
                If fbleft_v(adjust_rolling_index(sample_loc - back_k)) < vert_min(1) Then
                    vert_min(1) = fbleft_v(adjust_rolling_index(sample_loc - back_k))
                End If

                If fbleft_a(adjust_rolling_index(sample_loc - back_k)) > vert_max(2) Then
                    vert_max(2) = fbleft_a(adjust_rolling_index(sample_loc - back_k))
                End If
                If fbleft_a(adjust_rolling_index(sample_loc - back_k)) < vert_min(2) Then
                    vert_min(2) = fbleft_a(adjust_rolling_index(sample_loc - back_k))
                End If

                If fbleft_j(adjust_rolling_index(sample_loc - back_k)) > vert_max(3) Then
                    vert_max(3) = fbleft_j(adjust_rolling_index(sample_loc - back_k))
                End If

                If fbleft_j(adjust_rolling_index(sample_loc - back_k)) < vert_min(3) Then
                    vert_min(3) = fbleft_j(adjust_rolling_index(sample_loc - back_k))
                End If

                back_k = back_k + 1
            Loop Until back_k > 10

            ' Example: earlier first differences from -300 to 500 give a range of 800 and bounds
            ' -300 - 1920 = -2220 and 500 + 1920 = 2420, so a candidate difference of 6000 lies
            ' outside.
            For hat = 0 To 3
                vert_range(hat) = vert_max(hat) - vert_min(hat)
                vert_max_range(hat) = vert_max(hat) + (vert_range(hat) * mult)
                vert_min_range(hat) = vert_min(hat) - (vert_range(hat) * mult)
            Next hat

            ' And binds tighter than Or, so the test reads: the first, second or third difference
            ' lies strictly inside its envelope. Any one of them inside rejects the candidate, so
            ' all three must stand out.
            If fbleft_v(sample_loc) < vert_max_range(1) And fbleft_v(sample_loc) > vert_min_range(1) _
            Or fbleft_a(sample_loc) < vert_max_range(2) And fbleft_a(sample_loc) > vert_min_range(2) _
            Or fbleft_j(sample_loc) < vert_max_range(3) And fbleft_j(sample_loc) > vert_min_range(3) Then
                is_vert = 0
            End If

            ' Second check, against the frames after the candidate. The offsets start at 2 for
            ' first differences, 3 for second and 4 for third, the first ones whose values no
            ' longer involve the candidate's sample. They are capped at 5, so each envelope draws
            ' on at most four distinct frames.
            If is_vert = -1 Then

                For hat = 0 To 3
                    vert_max(hat) = -20000000
                    vert_min(hat) = 20000000
                    vert_range(hat) = 0
                    vert_min_range(hat) = 0
                    vert_max_range(hat) = 0
                Next hat
                back_k = 1
                Do
                    If fbleft(adjust_rolling_index(sample_loc + back_k) + 1) > vert_max(0) Then
                        vert_max(0) = fbleft(adjust_rolling_index(sample_loc + back_k + 1))
                    End If
                    If fbleft(adjust_rolling_index(sample_loc + back_k + 1)) < vert_min(0) Then
                        vert_min(0) = fbleft(adjust_rolling_index(sample_loc + back_k + 1))
                    End If

                    hat = back_k + 1
                    If hat > 5 Then
                        hat = 5
                    End If
                    If fbleft_v(adjust_rolling_index(sample_loc + hat)) > vert_max(1) Then
                        vert_max(1) = fbleft_v(adjust_rolling_index(sample_loc + hat))
                    End If
                    If fbleft_v(adjust_rolling_index(sample_loc + hat)) < vert_min(1) Then
                        vert_min(1) = fbleft_v(adjust_rolling_index(sample_loc + hat))
                    End If


                    hat = back_k + 2
                    If hat > 5 Then
                        hat = 5
                    End If
                    If fbleft_a(adjust_rolling_index(sample_loc + hat)) > vert_max(2) Then
                        vert_max(2) = fbleft_a(adjust_rolling_index(sample_loc + hat))
                    End If
                    If fbleft_a(adjust_rolling_index(sample_loc + hat)) < vert_min(2) Then
                        vert_min(2) = fbleft_a(adjust_rolling_index(sample_loc + hat))
                    End If

                    hat = back_k + 3
                    If hat > 5 Then
                        hat = 5
                    End If
                    If fbleft_j(adjust_rolling_index(sample_loc + hat)) > vert_max(3) Then
                        vert_max(3) = fbleft_j(adjust_rolling_index(sample_loc + hat))

                    End If
                    If fbleft_j(adjust_rolling_index(sample_loc + hat)) < vert_min(3) Then
                        vert_min(3) = fbleft_j(adjust_rolling_index(sample_loc + hat))

                    End If

                    back_k = back_k + 1
                Loop Until back_k > 5


                For hat = 0 To 3
                    vert_range(hat) = vert_max(hat) - vert_min(hat)
                    vert_max_range(hat) = vert_max(hat) + (vert_range(hat) * mult)
                    vert_min_range(hat) = vert_min(hat) - (vert_range(hat) * mult)
                Next hat


                If fbleft_v(sample_loc) < vert_max_range(1) And fbleft_v(sample_loc) > vert_min_range(1) _
                Or fbleft_a(sample_loc) < vert_max_range(2) And fbleft_a(sample_loc) > vert_min_range(2) _
                Or fbleft_j(sample_loc) < vert_max_range(3) And fbleft_j(sample_loc) > vert_min_range(3) Then
                    is_vert = 0
                End If

            End If

            If is_vert = -1 Then

                left_vert_cnt = left_vert_cnt + 1
                If left_vert_cnt >= vert_repeat_sensitivity Then

                    ' With vert_repeat_sensitivity at 1, this branch records each spike: its
                    ' second is frame \ rate, occ and cnt rise by 1, and the third difference with
                    ' the largest magnitude is kept for Value.
                    If left_vert_cnt = vert_repeat_sensitivity Then

                        vert_left_j = CLng(sample_byte / 4.0 - vert_repeat_sensitivity + 1.0) \ last_sample_rate

                        If sec_vert_tbl_occ_left(vert_left_j) = 0 Then
                            sec_vert_tbl_first_left(vert_left_j) = CLng(sample_byte / 4.0 - vert_repeat_sensitivity + 1.0)
                        End If

                        sec_vert_tbl_occ_left(vert_left_j) = sec_vert_tbl_occ_left(vert_left_j) + 1
                        sec_vert_tbl_cnt_left(vert_left_j) = sec_vert_tbl_cnt_left(vert_left_j) + vert_repeat_sensitivity

                        If Math.Abs(left_j) > Math.Abs(sec_vert_tbl_max_left(vert_left_j)) Then
                            sec_vert_tbl_max_left(vert_left_j) = left_j
                        End If

                    Else
                        sec_vert_tbl_cnt_left(vert_left_j) = sec_vert_tbl_cnt_left(vert_left_j) + 1

                    End If


                End If
                ' Reset right after counting, so each spike starts a new count and is its own
                ' occurrence.
                left_vert_cnt = 0

            End If

        Else

            left_vert_cnt = 0
        End If


        ' Right channel: the same three conditions and envelope checks, applied to the right-side
        ' rings.
        If ((right_j <= -1000 And fbright_a(sample_loc) <= -right_min_slope And fbright_v(sample_loc) <= -right_min_slope) Or _
            (right_j >= 1000 And fbright_a(sample_loc) >= right_min_slope And fbright_v(sample_loc) >= right_min_slope)) And _
            ((fbright_v(sample_loc) > 0 And fbright_a(sample_loc) > 0 And fbright_j(sample_loc) > 0) Or _
            (fbright_v(sample_loc) < 0 And fbright_a(sample_loc) < 0 And fbright_j(sample_loc) < 0)) And _
            ((fbright_v(sample_loc) > 0 And fbright_v(sample_loc) > fbright_v(adjust_rolling_index(sample_loc + 1))) Or _
            (fbright_v(sample_loc) < 0 And fbright_v(sample_loc) < fbright_v(adjust_rolling_index(sample_loc + 1)))) Then

            For hat = 0 To 3
                vert_max(hat) = -20000000
                vert_min(hat) = 20000000
                vert_range(hat) = 0
                vert_min_range(hat) = 0
                vert_max_range(hat) = 0
            Next hat
            is_vert = -1
            back_k = 1

            Do
                If fbright(adjust_rolling_index(sample_loc - back_k)) > vert_max(0) Then
                    vert_max(0) = fbright(adjust_rolling_index(sample_loc - back_k))
                End If
                If fbright(adjust_rolling_index(sample_loc - back_k)) < vert_min(0) Then
                    vert_min(0) = fbright(adjust_rolling_index(sample_loc - back_k))
                End If

                If fbright_v(adjust_rolling_index(sample_loc - back_k)) > vert_max(1) Then
                    vert_max(1) = fbright_v(adjust_rolling_index(sample_loc - back_k))
                End If
                If fbright_v(adjust_rolling_index(sample_loc - back_k)) < vert_min(1) Then
                    vert_min(1) = fbright_v(adjust_rolling_index(sample_loc - back_k))
                End If

                If fbright_a(adjust_rolling_index(sample_loc - back_k)) > vert_max(2) Then
                    vert_max(2) = fbright_a(adjust_rolling_index(sample_loc - back_k))
                End If
                If fbright_a(adjust_rolling_index(sample_loc - back_k)) < vert_min(2) Then
                    vert_min(2) = fbright_a(adjust_rolling_index(sample_loc - back_k))
                End If

                If fbright_j(adjust_rolling_index(sample_loc - back_k)) > vert_max(3) Then
                    vert_max(3) = fbright_j(adjust_rolling_index(sample_loc - back_k))
                End If

                If fbright_j(adjust_rolling_index(sample_loc - back_k)) < vert_min(3) Then
                    vert_min(3) = fbright_j(adjust_rolling_index(sample_loc - back_k))
                End If

                back_k = back_k + 1
            Loop Until back_k > 10

            For hat = 0 To 3
                vert_range(hat) = vert_max(hat) - vert_min(hat)
                vert_max_range(hat) = vert_max(hat) + (vert_range(hat) * mult)
                vert_min_range(hat) = vert_min(hat) - (vert_range(hat) * mult)
            Next hat

            If fbright_v(sample_loc) < vert_max_range(1) And fbright_v(sample_loc) > vert_min_range(1) _
            Or fbright_a(sample_loc) < vert_max_range(2) And fbright_a(sample_loc) > vert_min_range(2) _
            Or fbright_j(sample_loc) < vert_max_range(3) And fbright_j(sample_loc) > vert_min_range(3) Then
                is_vert = 0
            End If

            If is_vert = -1 Then

                For hat = 0 To 3
                    vert_max(hat) = -20000000
                    vert_min(hat) = 20000000
                    vert_range(hat) = 0
                    vert_min_range(hat) = 0
                    vert_max_range(hat) = 0
                Next hat
                back_k = 1

                Do
                    If fbright(adjust_rolling_index(sample_loc + back_k) + 1) > vert_max(0) Then
                        vert_max(0) = fbright(adjust_rolling_index(sample_loc + back_k + 1))
                    End If
                    If fbright(adjust_rolling_index(sample_loc + back_k + 1)) < vert_min(0) Then
                        vert_min(0) = fbright(adjust_rolling_index(sample_loc + back_k + 1))
                    End If

                    hat = back_k + 1
                    If hat > 5 Then
                        hat = 5
                    End If
                    If fbright_v(adjust_rolling_index(sample_loc + hat)) > vert_max(1) Then
                        vert_max(1) = fbright_v(adjust_rolling_index(sample_loc + hat))
                    End If
                    If fbright_v(adjust_rolling_index(sample_loc + hat)) < vert_min(1) Then
                        vert_min(1) = fbright_v(adjust_rolling_index(sample_loc + hat))
                    End If

                    hat = back_k + 2
                    If hat > 5 Then
                        hat = 5
                    End If
                    If fbright_a(adjust_rolling_index(sample_loc + hat)) > vert_max(2) Then
                        vert_max(2) = fbright_a(adjust_rolling_index(sample_loc + hat))
                    End If
                    If fbright_a(adjust_rolling_index(sample_loc + hat)) < vert_min(2) Then
                        vert_min(2) = fbright_a(adjust_rolling_index(sample_loc + hat))
                    End If

                    hat = back_k + 3
                    If hat > 5 Then
                        hat = 5
                    End If
                    If fbright_j(adjust_rolling_index(sample_loc + hat)) > vert_max(3) Then
                        vert_max(3) = fbright_j(adjust_rolling_index(sample_loc + hat))

                    End If
                    If fbright_j(adjust_rolling_index(sample_loc + hat)) < vert_min(3) Then
                        vert_min(3) = fbright_j(adjust_rolling_index(sample_loc + hat))

                    End If

                    back_k = back_k + 1
                Loop Until back_k > 5

                For hat = 0 To 3
                    vert_range(hat) = vert_max(hat) - vert_min(hat)
                    vert_max_range(hat) = vert_max(hat) + (vert_range(hat) * mult)
                    vert_min_range(hat) = vert_min(hat) - (vert_range(hat) * mult)
                Next hat

                If fbright_v(sample_loc) < vert_max_range(1) And fbright_v(sample_loc) > vert_min_range(1) _
                Or fbright_a(sample_loc) < vert_max_range(2) And fbright_a(sample_loc) > vert_min_range(2) _
                Or fbright_j(sample_loc) < vert_max_range(3) And fbright_j(sample_loc) > vert_min_range(3) Then
                    is_vert = 0
                End If
            End If


            If is_vert = -1 Then
                right_vert_cnt = right_vert_cnt + 1
                If right_vert_cnt >= vert_repeat_sensitivity Then
                    If right_vert_cnt = vert_repeat_sensitivity Then
                        vert_right_j = CLng(sample_byte / 4.0 - vert_repeat_sensitivity + 1.0) \ last_sample_rate

                        If sec_vert_tbl_occ_right(vert_right_j) = 0 Then
                            sec_vert_tbl_first_right(vert_right_j) = CLng(sample_byte / 4.0 - vert_repeat_sensitivity + 1.0)
                        End If

                        sec_vert_tbl_occ_right(vert_right_j) = sec_vert_tbl_occ_right(vert_right_j) + 1
                        sec_vert_tbl_cnt_right(vert_right_j) = sec_vert_tbl_cnt_right(vert_right_j) + vert_repeat_sensitivity

                        If Math.Abs(right_j) > Math.Abs(sec_vert_tbl_max_right(vert_right_j)) Then
                            sec_vert_tbl_max_right(vert_right_j) = right_j
                        End If

                    Else
                        sec_vert_tbl_cnt_right(vert_right_j) = sec_vert_tbl_cnt_right(vert_right_j) + 1

                    End If

                End If
                right_vert_cnt = 0

            End If

        Else
            right_vert_cnt = 0

        End If

    End Sub
    ''' <summary>
    ''' Wraps a slot index into 0 to fbmax - 1 with a single add or subtract, so it holds only for
    ''' inputs from -fbmax to 2 * fbmax - 1, a range every call in this module stays within.
    ''' Example: -1 gives 2000 and 2001 gives 0.
    ''' </summary>
    Function adjust_rolling_index(i As Long) As Long

        If i < 0 Then
            adjust_rolling_index = i + fbmax
        ElseIf i >= fbmax Then
            adjust_rolling_index = i - fbmax
        Else
            adjust_rolling_index = i
        End If

    End Function
    ''' <summary>
    ''' Writes the page start: the title text with &lt;BR&gt; turned into " - " for the window
    ''' title, then a three-cell borderless table that shows the title centered in large bold type.
    ''' </summary>
    Sub html_write_heading(c As IO.StreamWriter, tit As String)

        c.Writeline(g_html_head1)
        c.Writeline(Replace(tit, g_html_br, " - "))
        c.Writeline(g_html_head2)


        c.Writeline(g_html_start_table_header)
        c.Writeline("<tr><td width=20%> </td><td width=60%><center><FONT SIZE=+2><b>" & tit & "<b></FONT><center></td><td width=20%> </td></tr>")
        c.Writeline(g_html_end_table)


    End Sub
    ''' <summary>
    ''' Writes one row of table tblno, columns 1 to g_html_table_last(tblno). heading = -1 first
    ''' starts a new bordered table and writes the headings as th cells with their widths. Any other
    ''' value writes the g_html_table cells, using g_html_table_fmt when it is set. Blank or
    ''' all-space texts are written as &amp;nbsp;.
    ''' </summary>
    Sub html_write_table_row_fmt(c As IO.StreamWriter, heading As Integer, tblno As Integer)

        Dim i As Integer
        Dim ch As String
        Dim temp As String

        If heading = -1 Then
            c.Write(g_html_start_table)
            ch = g_html_add_row
            For i = 1 To g_html_table_last(tblno)
                temp = g_html_table_heading(tblno, i)
                If Len(RTrim(temp)) = 0 Then
                    temp = g_html_nbsp
                End If
                ch = ch & g_html_add_width_head & g_html_table_width(tblno, i) & g_html_add_width_end & temp & g_html_end_head
            Next i

            ch = ch & g_html_end_row
            c.Writeline(ch)

        Else
            ch = g_html_add_row
            For i = 1 To g_html_table_last(tblno)
                temp = g_html_table(tblno, i)
                If Len(RTrim(temp)) = 0 Then
                    temp = g_html_nbsp
                End If
                If g_html_table_fmt(tblno, i) = "" Then
                    ch = ch & g_html_add_width_item & g_html_table_width(tblno, i) & g_html_add_width_end & temp & g_html_end_item
                Else
                    ch = ch & g_html_table_fmt(tblno, i) & temp & g_html_end_item
                End If
            Next i
            ch = ch & g_html_end_row

            c.Writeline(ch)

        End If

    End Sub
    ''' <summary>
    ''' Joins columns 1 to g_html_table_last(tblno) + 4 with tab_char on one line; for table 2 that
    ''' is 22 fields in column order, which load_grid_from_file relies on.
    ''' </summary>
    Sub write_table_row_to_tab_file(b As IO.StreamWriter, tblno As Long)

        Dim ch As String
        Dim j As Integer

        ch = g_html_table(tblno, 1)
        For j = 2 To g_html_table_last(tblno) + 4
            ch = ch & tab_char & g_html_table(tblno, j)
        Next
        b.Writeline(ch)

    End Sub
    ''' <summary>
    ''' Rebuilds Form2's grid from a tab file written by find_flaws. Each line is split into
    ''' temp_text(2, 1...), the same numbering as g_html_table(2, ...), so flag_row_cells can color
    ''' it. Fields 1 to 9 and 11 to 20 fill the 19 grid cells, leaving out the separator field 10.
    ''' </summary>
    Sub load_grid_from_file(fn As String)

        Dim br As System.IO.StreamReader
        Dim rl As String
        Dim upper As Long
        Dim lower As Integer
        Dim i As Integer
        Dim m As Integer
        Dim offset As Integer
        Dim temp_row(table_last_2 + 4) As Integer
        Dim temp_text(3, g_html_table_width_max) As String

        br = New System.IO.StreamReader(fn)
        Form2.DataGridView1.Rows.Clear()

        Form2.form2_init()
        While Not br.EndOfStream
            rl = br.ReadLine()
            upper = Len(rl)
            lower = -1
            offset = 1
            m = 0

            ' Splits on tabs. Example: a<TAB>b<TAB>c stores a and b here and c after the loop. A
            ' line without a tab stores nothing, and fields missing from a short line keep the
            ' previous line's values.
            Do Until lower = 0
                lower = InStr(offset, rl, tab_char)
                If lower > 0 Then
                    m = m + 1
                    ' Each field is trimmed of leading and trailing spaces.
                    temp_text(2, m) = LTrim(RTrim(Mid(rl, offset, lower - offset)))
                    offset = lower + 1
                End If
            Loop

            If m > 0 Then

                m = m + 1
                lower = upper + 1
                temp_text(2, m) = LTrim(RTrim(Mid(rl, offset, lower - offset)))

            End If

            Form2.DataGridView1.Rows.Add(
                temp_text(2, 1),
                temp_text(2, 2),
                temp_text(2, 3),
                temp_text(2, 4),
                temp_text(2, 5),
                temp_text(2, 6),
                temp_text(2, 7),
                temp_text(2, 8),
                temp_text(2, 9),
                temp_text(2, 11),
                temp_text(2, 12),
                temp_text(2, 13),
                temp_text(2, 14),
                temp_text(2, 15),
                temp_text(2, 16),
                temp_text(2, 17),
                temp_text(2, 18),
                temp_text(2, 19),
                temp_text(2, 20)
                )

            ' Flag index i equals the grid cell index here, because the grid skips field 10: cell
            ' 6 is the left Len and cell 14 the right Len.
            flag_row_cells(temp_text, temp_row)

            For i = 0 To table_last_2 + 1
                Select Case temp_row(i)

                    Case 1
                        ' 1 and 2 map to cyan and green, in brighter shades when gridcolorsbright
                        ' is -1.
                        If My.Settings.gridcolorsbright = -1 Then
                            Form2.DataGridView1.Rows.Item(Form2.DataGridView1.Rows.Count - 1).Cells(i).Style.BackColor = Color.Cyan

                        Else

                            Form2.DataGridView1.Rows.Item(Form2.DataGridView1.Rows.Count - 1).Cells(i).Style.BackColor = Color.LightCyan
                        End If

                    Case 2

                        If My.Settings.gridcolorsbright = -1 Then
                            Form2.DataGridView1.Rows.Item(Form2.DataGridView1.Rows.Count - 1).Cells(i).Style.BackColor = Color.MediumSpringGreen
                        Else
                            Form2.DataGridView1.Rows.Item(Form2.DataGridView1.Rows.Count - 1).Cells(i).Style.BackColor = Color.LightGreen
                        End If
                End Select
            Next

        End While

        ' Uses the last line read: field 21 is the first file's short name and field 22 the total
        ' length.
        Form2.Text = "Grid for: " & temp_text(2, 21) & " Time: " & temp_text(2, 22)


        br.Close()

    End Sub
    ''' <summary>
    ''' Sets g_flag from one row of g (first index 2, columns numbered as in table 2), where index k
    ''' means grid cell k: 6 and 14 are the Len cells, 8 and 16 the Value cells, 3, 4, 11 and 12 the
    ''' track time cells, and 0 the type cell. The text in column 1 picks the checks: drop, clip and
    ''' vert by name, and every horz type, which always contains a hyphen, by Case Else.
    ''' </summary>
    Sub flag_row_cells(ByRef g(,) As String, ByRef g_flag() As Integer)
        ' 1 means flag 2 means stronger flag

        Dim i As Integer

        For i = 0 To table_last_2 + 4
            g_flag(i) = 0
        Next

        Select Case g(2, 1)

            Case "drop"

                ' Len holds seconds, so the frame threshold is divided by 44100: the default 50
                ' becomes about 0.00113 s.
                If Val(g(2, 7)) > flag_drop_cnt / 44100 Then
                    g_flag(6) = 1
                End If
                If Val(g(2, 16)) > flag_drop_cnt / 44100 Then
                    g_flag(14) = 1
                End If


                ' near_track_boundary gets the track start time, its fraction, the run length and
                ' column 20, the track length of the row's heading track.
                If near_track_boundary(g(2, 4), g(2, 5), g(2, 7), g(2, 20)) = -1 Then
                    g_flag(3) = 2
                    g_flag(4) = 2
                End If

                If near_track_boundary(g(2, 13), g(2, 14), g(2, 16), g(2, 20)) = -1 Then
                    g_flag(11) = 2
                    g_flag(12) = 2
                End If


            Case "clip"

                If Val(g(2, 7)) > flag_clip_cnt / 44100 Then
                    g_flag(6) = 1
                End If
                If Val(g(2, 16)) > flag_clip_cnt / 44100 Then
                    g_flag(14) = 1
                End If

            Case "vert"

                ' Occ counts spikes; reaching flag_vert_cnt flags cell 6, the Len cell.
                If Val(g(2, 8)) >= flag_vert_cnt Then
                    g_flag(6) = 1
                End If
                If Val(g(2, 17)) >= flag_vert_cnt Then
                    g_flag(14) = 1
                End If

                ' Value magnitude above flag_vert_value flags it, for example -12000 or 12000 with
                ' the default of 10000.
                If Val(g(2, 9)) > flag_vert_value Or Val(g(2, 9)) < flag_vert_value * -1 Then
                    g_flag(8) = 1
                End If
                If Val(g(2, 18)) > flag_vert_value Or Val(g(2, 18)) < flag_vert_value * -1 Then
                    g_flag(16) = 1
                End If

                If near_track_boundary(g(2, 4), g(2, 5), g(2, 7), g(2, 20)) = -1 Then
                    g_flag(3) = 2
                    g_flag(4) = 2
                End If

                If near_track_boundary(g(2, 13), g(2, 14), g(2, 16), g(2, 20)) = -1 Then
                    g_flag(11) = 2
                    g_flag(12) = 2
                End If


            Case Else

                If Val(g(2, 7)) > flag_horz_cnt / 44100 Then
                    g_flag(6) = 1
                End If
                If Val(g(2, 16)) > flag_horz_cnt / 44100 Then
                    g_flag(14) = 1
                End If


                ' For sides typed p, a low Value is flagged: a magnitude under flag_horz_value
                ' (default 20000).
                Select Case g(2, 1)
                    Case "p-p"
                        If Val(g(2, 9)) < flag_horz_value And Val(g(2, 9)) > flag_horz_value * -1 Then
                            g_flag(8) = 1
                        End If
                        If Val(g(2, 18)) < flag_horz_value And Val(g(2, 18)) > flag_horz_value * -1 Then
                            g_flag(16) = 1
                        End If


                    Case "p-"
                        If Val(g(2, 9)) < flag_horz_value And Val(g(2, 9)) > flag_horz_value * -1 Then
                            g_flag(8) = 1
                        End If

                    Case "-p"
                        If Val(g(2, 18)) < flag_horz_value And Val(g(2, 18)) > flag_horz_value * -1 Then
                            g_flag(16) = 1
                        End If

                End Select

                ' With only one side typed p, the type cell is flagged when the other side's
                ' fraction reads above 0; an empty cell reads 0. Every other combination except
                ' p-p flags the type cell and checks both sides against the track edges.
                Select Case g(2, 1)
                    Case "p-p"

                    Case "p-"
                        If Val(g(2, 14)) > 0 Then
                            g_flag(0) = 1
                        End If

                        If near_track_boundary(g(2, 13), g(2, 14), g(2, 16), g(2, 20)) = -1 Then
                            g_flag(11) = 2
                            g_flag(12) = 2
                        End If

                    Case "-p"

                        If Val(g(2, 5)) > 0 Then
                            g_flag(0) = 1
                        End If

                        If near_track_boundary(g(2, 4), g(2, 5), g(2, 7), g(2, 20)) = -1 Then
                            g_flag(3) = 2
                            g_flag(4) = 2
                        End If


                    Case Else
                        g_flag(0) = 1


                        If near_track_boundary(g(2, 4), g(2, 5), g(2, 7), g(2, 20)) = -1 Then
                            g_flag(3) = 2
                            g_flag(4) = 2
                        End If

                        If near_track_boundary(g(2, 13), g(2, 14), g(2, 16), g(2, 20)) = -1 Then
                            g_flag(11) = 2
                            g_flag(12) = 2
                        End If


                End Select

        End Select

    End Sub
    ''' <summary>
    ''' Returns -1 when a run starts within flag_track_boundary seconds of its track's start or ends
    ''' within that distance of the track's end, and 0 otherwise. t1 is MMM:SS, t2 the fraction,
    ''' leng the length in seconds and t_end the track length as MMM:SS.SSSS. An empty t1, where
    ''' that side has no run, gives 0.
    ''' </summary>
    Function near_track_boundary(t1 As String, t2 As String, leng As String, t_end As String) As Integer

        Dim ptr As Integer
        Dim pto_1 As Single
        Dim pto_2 As Single

        If LTrim(t1) = "" Then
            near_track_boundary = 0
            Exit Function

        End If
        ' Minutes before the colon and seconds after it, plus the fraction: 002:05 with .2500
        ' gives 125.25 s, while 000:00 with .5000 gives 0.5, below 1, so -1.
        ptr = InStr(1, t1, ":")

        If ptr = 0 Then
            near_track_boundary = 0

            Exit Function
        End If

        pto_1 = Val(Mid(t1, 1, ptr - 1)) * 60 + Val(Mid(t1, ptr + 1, Len(t1) - ptr)) + Val(t2)
        If pto_1 < flag_track_boundary Then
            near_track_boundary = -1
            Exit Function
        End If

        ' Adds the run length to get the run's end time.
        pto_1 = pto_1 + Val(leng)

        ptr = InStr(1, t1, ":")

        If ptr = 0 Then
            near_track_boundary = 0

            Exit Function
        End If

        ' Reuses the colon position found in t1; both strings come from fmt_time, so the colon is
        ' the fourth character in each. Everything after the colon is read, so the whole track
        ' length counts. Example: a track length of "004:10.5000" gives 250.5, and a flaw at
        ' 249.3 s lasting 0.01 s ends 1.19 s before it and is not flagged.
        pto_2 = Val(Mid(t_end, 1, ptr - 1)) * 60 + Val(Mid(t_end, ptr + 1, Len(t_end) - ptr))


        If pto_2 - pto_1 < flag_track_boundary Then
            near_track_boundary = -1
            Exit Function
        End If

        near_track_boundary = 0


    End Function
    ''' <summary>
    ''' Creates Documents\DigiFlawFinder and the subfolder s inside it by changing the process's
    ''' current directory, which stays at Documents\DigiFlawFinder afterwards; the relative
    ''' CreateDirectory(s) depends on that. Errors in either step are swallowed, so a failure shows
    ''' only when a file is later created there.
    ''' </summary>
    Sub make_directory(s As String)

        Dim ex As Exception
        Dim pathString As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

        Try
            IO.Directory.SetCurrentDirectory(pathString)
            IO.Directory.CreateDirectory(file_root)
            IO.Directory.SetCurrentDirectory(file_root)
        Catch ex
        End Try


        Try
            IO.Directory.CreateDirectory(s)
        Catch ex
        End Try

    End Sub
    ''' <summary>
    ''' Runs find_flaws once per file or folder named on the command line. Arguments of 4 characters
    ''' or fewer, and those ending in .txt or .bat, are skipped. After a folder argument, every
    ''' later argument is taken as the folder to copy the latest report into, and the last one wins.
    ''' A file must end in .wav; a folder contributes the .wav files in itself and in its direct
    ''' subfolders.
    ''' </summary>
    Sub cmdline_process()


        Dim cmdline_msg As String
        Dim folder_cnt As Integer = 0

        copy_dgf_html_to_folder = ""
        cmdline_log_error = 0

        make_directory("log")

        ' Default log path, used when no log was chosen or when the chosen one cannot be written.
        cmdline_default_txt = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & file_root & "\log\" & "cmdlinelog.txt"

        If cmdline_txt = "" Then
            cmdline_txt = cmdline_default_txt
        End If


        For Each arg As String In My.Application.CommandLineArgs
            ' folder_cnt > 0 is checked first, so a copy destination is still taken after logging
            ' has failed.
            If folder_cnt > 0 Then
                copy_dgf_html_to_folder = arg
                Continue For

            End If
            If cmdline_log_error Then Continue For
            If Len(arg) <= 4 Then Continue For
            ' Last four characters, compared case-sensitively.
            Select Case Mid(arg, Len(arg) - 3, 4)
                Case ".txt"
                    Continue For
                Case ".bat"
                    Continue For
            End Select
            '
            ' if we get here then the command line element is a file or folder to process
            '
            cmdline_folder_type = 0
            cmdline_error = 0
            cmdline_folder = arg

            If My.Computer.FileSystem.FileExists(arg) Then
                cmdline_folder_type = 1
            End If
            If My.Computer.FileSystem.DirectoryExists(arg) Then
                cmdline_folder_type = 2
            End If

            If cmdline_folder_type = 0 Then
                display_msgbox("could not find file/directory")
                Continue For
            End If

            Form1.clr_click_sub()

            Select Case cmdline_folder_type
                Case 1
                    If Mid(cmdline_folder, Len(cmdline_folder) - 4 + 1, 4) = ".wav" Then
                        Form1.ListBox1.Items.Add(cmdline_folder)
                        have_one_directory = 0
                        ' find_flaws builds the report file names from Form1.Text; for a file,
                        ' file_shorten_1 keeps up to three path parts.
                        Form1.Text = "DigiFlawFinder: " & file_shorten_1(Form1.ListBox1.Items(0).ToString) & " (f)"
                    Else
                        display_msgbox("not a wav file")
                        Continue For
                    End If
                Case 2

                    folder_cnt = folder_cnt + 1
                    '
                    ' first do all files in cmdline directory
                    '
                    Try


                        ' Errors listing the folder or a subfolder are swallowed, so that part
                        ' just adds no files.
                        For Each fn_from_cmdline_folder As String In My.Computer.FileSystem.GetFiles(cmdline_folder)
                            If Mid(fn_from_cmdline_folder, Len(fn_from_cmdline_folder) - 4 + 1, 4) = ".wav" Then
                                Form1.ListBox1.Items.Add(fn_from_cmdline_folder)
                            End If
                        Next

                    Catch ex As Exception

                    End Try
                    '
                    ' then the files in the first level subdirectories of cmdline_folder
                    '
                    Try
                        For Each drs As String In My.Computer.FileSystem.GetDirectories(cmdline_folder)
                            Try
                                For Each wav_file As String In My.Computer.FileSystem.GetFiles(drs)
                                    If Mid(wav_file, Len(wav_file) - 4 + 1, 4) = ".wav" Then
                                        Form1.ListBox1.Items.Add(wav_file)

                                    End If

                                Next
                            Catch ex As Exception

                            End Try

                        Next

                    Catch ex As Exception

                    End Try

                    have_one_directory = -1
                    ' For a folder, only its last name part goes into the title.
                    Form1.Text = "DigiFlawFinder: " & file_shorten(cmdline_folder) & " (d)"
            End Select

            Form1.set_title_to_working()

            find_flaws()

            If cancel_find = -1 Then

                display_msgbox("canceled by user")
            End If

            ' Log lines start with 0= for success or 1= for messages from display_msgbox, then the
            ' time and the argument.
            If cmdline_error = 0 Then
                cmdline_msg = "0=" & Format(Now, "yyyy-MM-dd hh:mm:ss") & " = " & _
                    cmdline_folder & " = success" & new_line_char
                Try
                    IO.File.AppendAllText(cmdline_txt, cmdline_msg)
                Catch ex As Exception
                    Application.DoEvents()
                    ' On failure, the same line plus a note is tried on the default log; if that
                    ' fails too, a box shows it and later file and folder arguments are skipped.
                    cmdline_msg = cmdline_msg & " - Failed to write to log file: " & cmdline_txt & " - trying default log file" & new_line_char

                    Try
                        IO.File.AppendAllText(cmdline_default_txt, cmdline_msg)
                    Catch ex2 As Exception
                        cmdline_msg = cmdline_msg & " - Failed to write to default log file: " & cmdline_default_txt & new_line_char

                        MsgBox(cmdline_msg)
                        cmdline_log_error = -1
                    End Try
                    cmdline_error = -1

                End Try

            End If



        Next

        ' Copies the latest report as DigiFlawFinder-<report name> into the destination folder,
        ' overwriting a file of that name.
        If copy_dgf_html_to_folder > "" Then
            Try
                My.Computer.FileSystem.CopyFile(file_html, copy_dgf_html_to_folder & "\" & file_root & "-" & get_just_filename(file_html), True)

            Catch ex As Exception
                display_msgbox("could not copy report to: " & copy_dgf_html_to_folder)
            End Try

        End If

        ' An existing batch file named by cmdline_bat is started after all arguments.
        If cmdline_bat > "" Then
            If My.Computer.FileSystem.FileExists(cmdline_bat) Then
                Process.Start(cmdline_bat)
            End If


        End If

        ' From here on, display_msgbox shows boxes again.
        cmdline_folder_last = 0

    End Sub

    ''' <summary>
    ''' Shows s in a box or, in command-line mode (cmdline_folder_last nonzero), appends a 1= line
    ''' with the time and argument to the log. A failed write retries on the default log and
    ''' switches cmdline_txt to it; if that also fails, a box appears and cmdline_log_error is set.
    ''' Either way cmdline_error becomes -1, which suppresses the run's success line.
    ''' </summary>
    Sub display_msgbox(ByVal s As String)

        If cmdline_folder_last = 0 Then
            MsgBox(s)
        Else
            Dim cmdline_temp As String
            cmdline_temp = "1=" & Format(Now, "yyyy-MM-dd hh:mm:ss") & " = " & _
                        cmdline_folder & " = " & s & new_line_char

            Try
                IO.File.AppendAllText(cmdline_txt, cmdline_temp)
            Catch ex As Exception
                Application.DoEvents()
                cmdline_temp = cmdline_temp & " - Failed to write to log file: " & cmdline_txt & " - trying default log file" & new_line_char

                Try
                    IO.File.AppendAllText(cmdline_default_txt, cmdline_temp)
                Catch ex2 As Exception
                    MsgBox(cmdline_temp & " - which failed as did the default log file: " & cmdline_default_txt)
                    cmdline_log_error = -1
                End Try

                cmdline_txt = cmdline_default_txt

            End Try
            cmdline_error = -1
        End If

    End Sub
    ''' <summary>
    ''' Returns the text after the last backslash; a path without one, or ending in one, gives an
    ''' empty string. Example: C:\r\x.html gives x.html.
    ''' </summary>
    Function get_just_filename(fil As String) As String
        Dim pos As Integer

        pos = InStrRev(fil, "\")

        If pos > 0 And pos < Len(fil) Then
            get_just_filename = Mid(fil, pos + 1, Len(fil) - pos)

        Else
            get_just_filename = ""
        End If

    End Function

End Module
