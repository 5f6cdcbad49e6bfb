''' <summary>
''' Shows a grid of rows and drives an external wave editor to the selected row's time span by
''' activating the editor's window and sending keystrokes to it. CellEnter records the current row
''' and column, and double-click, Show, Next and Previous all go through show_editor to
''' show_cooledit. show_cooledit picks a cell group, gets start and end times from
''' fmt_cooledit_time, and highlights the looked-up cells. Clicking column 17 toggles a dark-red
''' mark, and SubReport collects the marked rows into one grouped text line that it writes to a
''' file. Form2_Load restores saved window and column sizes and records baseline widths, which
''' SizeChanged and ColumnWidthChanged use so that column 17 absorbs form growth and the grid widens
''' along with its columns.
''' </summary>
Public Class Form2

    Dim curr_cell As DataGridViewCell
    ''' <summary>
    ''' curr_row and curr_col are set by CellEnter and moved by Next and Previous. prev_row_lookup
    ''' and prev_col_lookup locate the highlighted cell pair, and -1 means there is none.
    ''' </summary>
    Public curr_row, curr_col, prev_row_lookup, prev_col_lookup, last_col As Integer

    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick

        ' Column 17 acts as a mark toggle: a click flips its text colour between dark red and the
        ' default. Header clicks (row -1) are ignored.
        If e.ColumnIndex = 17 AndAlso e.RowIndex >= 0 Then
            If DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.ForeColor = Color.DarkRed Then
                DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.ForeColor = Color.Empty
            Else
                DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.ForeColor = Color.DarkRed
            End If
            ' Moves the current cell to column 18, which must exist. Because CellEnter ignores
            ' columns 17 and up, curr_row and curr_col keep the last lookup position.
            DataGridView1.CurrentCell = DataGridView1(e.ColumnIndex + 1, e.RowIndex)
        End If

    End Sub

    Private Sub DataGridView1_CellContentDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentDoubleClick
        show_editor()
    End Sub

    Sub show_cooledit()

        Dim s, s1, st1, st2, sk1, sk2, sk3, fnam As String
        Dim j, jtim As Integer
        Dim time2 As Single

        ' This script path is used only when alternate_sendkeys is set, and it is overwritten on
        ' each lookup.
        fnam = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\DigiFlawFinder\log\digiflawfinder_grid_sendkeys.vbs"  ' default location

        st1 = ""
        st2 = ""
        jtim = InStr(1, Me.Text, " Time: ")
        If jtim > 0 Then
            ' Expects three-digit minutes right after " Time: ", as fmt_time writes them, then
            ' seconds: "... Time: 003:25.4000" gives 3*60+25.4 = 205.4. Val stops at the first
            ' non-numeric character.
            time2 = Val(Mid(Me.Text, jtim + 7, Len(Me.Text) - jtim - 14)) * 60 + Val(Mid(Me.Text, jtim + 11, Len(Me.Text) - jtim - 10))
        End If
        ' Columns below 9 prefer the cell group at column 1, and other columns prefer the group at
        ' 9. Each falls back to the other group when its first cell is empty. Cells j and j+1 give
        ' the time, and cell j+5 gives ln.
        If curr_col < 9 Then
            j = 1
            If DataGridView1.Rows(curr_row).Cells(j).Value = "" Then
                j = 9
            End If
        Else
            j = 9
            If DataGridView1.Rows(curr_row).Cells(j).Value = "" Then
                j = 1
            End If
        End If

        fmt_cooledit_time(DataGridView1.Rows(curr_row).Cells(j).Value + DataGridView1.Rows(curr_row).Cells(j + 1).Value, _
                        DataGridView1.Rows(curr_row).Cells(j + 5).Value, st1, st2, time2)

        ' Clears the previous lookup's highlighted pair. form2_init sets -1, so the first lookup
        ' skips this.
        If Not prev_row_lookup = -1 Then
            DataGridView1.Rows(prev_row_lookup).Cells(prev_col_lookup).Style.BackColor = Color.Empty
            DataGridView1.Rows(prev_row_lookup).Cells(prev_col_lookup + 1).Style.BackColor = Color.Empty
        End If

        prev_row_lookup = curr_row
        prev_col_lookup = j

        ' -1 is the setting's true value: bright mode uses full yellow, otherwise light yellow.
        If My.Settings.gridcolorsbright = -1 Then
            DataGridView1.Rows(prev_row_lookup).Cells(prev_col_lookup).Style.BackColor = Color.Yellow
            DataGridView1.Rows(prev_row_lookup).Cells(prev_col_lookup + 1).Style.BackColor = Color.Yellow
        Else
            DataGridView1.Rows(prev_row_lookup).Cells(prev_col_lookup).Style.BackColor = Color.LightYellow
            DataGridView1.Rows(prev_row_lookup).Cells(prev_col_lookup + 1).Style.BackColor = Color.LightYellow
        End If

        s1 = ""
        sk1 = ""
        sk2 = ""
        sk3 = ""


        ' s1 is the window title to activate. sk1, sk2 and sk3 are sent before the start time,
        ' between start and end, and after the end. For cooledit, the title is the form title from
        ' character 11 up to " Time: ", and the keys use SendKeys syntax (% is Alt). Any other
        ' editor value leaves all four empty.
        Select Case My.Settings.waveditor
            Case "cooledit"
                s1 = Mid(Me.Text, 11, jtim - 11)
                sk1 = "%VV"
                sk2 = "{TAB}"
                sk3 = "{TAB}{ENTER}"

            Case "custom"
                ' A custom title wins when it is set; otherwise the same slice of the form title
                ' is used as for cooledit.
                If My.Settings.customtitle > "" Then
                    s1 = My.Settings.customtitle
                Else
                    s1 = Mid(Me.Text, 11, jtim - 11)
                End If
                sk1 = My.Settings.customkeys1
                sk2 = My.Settings.customkeys2
                sk3 = My.Settings.customkeys3
        End Select

        Try
            ' AppActivate throws when no window matches s1, which lands in the outer Catch, so
            ' keys are sent only after a matching window is activated.
            AppActivate(s1)
            ' Alternate mode writes the three SendKeys calls into a VBS script, where the doubled
            ' quotes put each key string in quotes.
            If My.Settings.alternate_sendkeys = -1 Then
                s = "set WshShell = WScript.CreateObject(""WScript.Shell"")" & Chr(13) & Chr(10)
                s = s & "WshShell.SendKeys """ & sk1 & """" & Chr(13) & Chr(10)
                s = s & "WshShell.SendKeys """ & st1 & sk2 & """" & Chr(13) & Chr(10)
                s = s & "WshShell.SendKeys """ & st2 & sk3 & """" & Chr(13) & Chr(10)
                make_directory("log")
                Try
                    System.IO.File.WriteAllText(fnam, s)
                Catch ex As Exception
                    MsgBox("could not write to file: " & fnam)
                    Exit Sub
                End Try
                ' Process.Start opens the script by file association, so a separate process sends
                ' the keys asynchronously.
                Process.Start(fnam)
            Else
                ' Direct mode sends the same three sequences from this process.
                My.Computer.Keyboard.SendKeys(sk1)
                My.Computer.Keyboard.SendKeys(st1 & sk2)
                My.Computer.Keyboard.SendKeys(st2 & sk3)
            End If
        Catch ex As Exception
            MsgBox("could not find wav viewer window titled: " + s1)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a start and end time pair, formatted m:ss.fff, around the time in s. The pair is
    ''' widened on each side by ln plus 0.005 seconds and kept within 0 to tottime.
    ''' </summary>
    Sub fmt_cooledit_time(ByVal s As String, ByRef ln As String, ByRef s1 As String, ByRef s2 As String, ByVal tottime As Single)
        Dim neg, pos As Single
        Dim minutes1, minutes2 As Long
        Dim seconds1, seconds2 As Single
        Dim p1, p2, p3 As Long

        ' An empty time yields empty strings, so the editor receives only the fixed keys.
        If Len(s) = 0 Then
            s1 = ""
            s2 = ""
            Exit Sub
        End If

        neg = 0
        pos = 0

        ' s must contain ':' and '.'. The text before ':', the text between them and the text from
        ' '.' onward are added as minutes, whole seconds and fraction by implicit conversion.
        p1 = InStr(1, s, ":")
        p2 = InStr(1, s, ".")

        ' Example: s = "1:05.250" and ln = "0.495" give 65.25 - 0.005 - 0.495 = 64.75, which is
        ' formatted as "1:04.750". Fractions are truncated to milliseconds, not rounded.
        seconds1 = CDbl(Mid(s, 1, p1 - 1)) * 60 + Mid(s, p1 + 1, p2 - p1 - 1) + _
        Mid(s, p2, Len(s) - p2 + 1) - 0.005 - ln
        ' A start before 0 is clamped, and the overshoot is kept in neg so the end moves later by
        ' the same amount and the span width is kept.
        If seconds1 < 0 Then
            neg = seconds1
            seconds1 = 0
        End If
        ' Splits the value into whole minutes, whole seconds p3 and a fraction truncated to three
        ' decimals.
        minutes1 = Fix(seconds1) \ 60
        p3 = Fix(seconds1) - minutes1 * 60
        seconds1 = Fix((seconds1 - minutes1 * 60 - p3) * 1000) / 1000

        s1 = Format(minutes1, "#0") & ":" & Format(p3, "00") & Format(seconds1, ".000")

        ' In the example, the end is 65.25 + 0.005 + 0.495 = 65.75, giving "1:05.750". Subtracting
        ' neg adds any start overshoot.
        seconds2 = CDbl(Mid(s, 1, p1 - 1)) * 60 + Mid(s, p1 + 1, p2 - p1 - 1) + _
        Mid(s, p2, Len(s) - p2 + 1) + 0.005 + ln - neg
        ' An end past tottime is clamped, and the overshoot is kept in pos for moving the start
        ' earlier.
        If seconds2 > tottime Then
            pos = seconds2 - tottime
            seconds2 = tottime
        End If
        minutes2 = Fix(seconds2) \ 60
        p3 = Fix(seconds2) - minutes2 * 60
        seconds2 = Fix((seconds2 - minutes2 * 60 - p3) * 1000) / 1000

        s2 = Format(minutes2, "#0") & ":" & Format(p3, "00") & Format(seconds2, ".000")

        ' The start moves earlier by pos, again floored at 0, only when it was not already
        ' clamped. If both ends overshoot, both are simply clamped.
        If pos > 0 And neg = 0 Then
            seconds1 = CDbl(Mid(s, 1, p1 - 1)) * 60 + Mid(s, p1 + 1, p2 - p1 - 1) + _
            Mid(s, p2, Len(s) - p2 + 1) - 0.005 - ln - pos
            If seconds1 < 0 Then
                seconds1 = 0
            End If
            minutes1 = Fix(seconds1) \ 60
            p3 = Fix(seconds1) - minutes1 * 60
            seconds1 = Fix((seconds1 - minutes1 * 60 - p3) * 1000) / 1000

            s1 = Format(minutes1, "#0") & ":" & Format(p3, "00") & Format(seconds1, ".000")
        End If

    End Sub

    Private Sub show_editor()

        ' Any non-empty waveditor goes on to show_cooledit, which acts only on cooledit and
        ' custom.
        If My.Settings.waveditor > "" Then
            show_cooledit()
        Else
            MsgBox("need to have a compatible wav editor selected in options")
        End If

    End Sub

    Private Sub Menu_next_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_next.Click
        ' show next row's file in editor

        If curr_row = DataGridView1.Rows.Count - 1 Then
            MsgBox("at end of grid")
            Exit Sub
        End If
        ' curr_col is left unchanged, so the same group preference applies to the new row.
        curr_row = curr_row + 1
        ' Scrolls one row only while the row is past the first half-page and not within the last
        ' half-page, which keeps it near mid-view. For example, with 20 of 100 rows displayed,
        ' rows 11 to 90 scroll.
        If curr_row > (DataGridView1.DisplayedRowCount(False) / 2) And _
        curr_row <= DataGridView1.RowCount - (DataGridView1.DisplayedRowCount(False) / 2) Then
            DataGridView1.FirstDisplayedScrollingRowIndex = DataGridView1.FirstDisplayedScrollingRowIndex + 1
        End If

        show_editor()

    End Sub

    Private Sub Menu_Show_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Show.Click
        show_editor()
    End Sub
    ''' <summary>
    ''' These baselines are recorded at the end of Form2_Load, and form_width stays 0 until then.
    ''' </summary>
    Dim form_width, form_height, grid_width, grid_height, col17_width As Integer
    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim i As Integer
        Dim s As String

        form2_init()
        col17_resize_off = False
        ' gridsizing holds a 5-digit height at character 1, the width at 7, and column i at
        ' 13+i*6. The loop stops at the last column or before a field would run past the end: a
        ' 23-character string holds two columns, at 13 and 19.
        If My.Settings.gridsizing > "" Then
            s = My.Settings.gridsizing
            i = 0
            Do While i <= DataGridView1.Columns.Count - 1 And 17 + i * 6 <= Len(s)
                DataGridView1.Columns(i).Width = Val(Mid(s, 13 + i * 6, 5))
                i = i + 1
            Loop
            ' Setting the size fires SizeChanged, which does nothing on first load because
            ' form_width is still 0.
            Me.Height = Val(Mid(s, 1, 5))
            Me.Width = Val(Mid(s, 7, 5))
        End If
        ' Records the baselines that the resize handlers measure changes against: column 17's
        ' width, the total column width (with col_tot_new starting equal to it), and the form and
        ' grid sizes.
        col17_width = DataGridView1.Columns(17).Width
        col_tot = 0
        For i = 0 To DataGridView1.Columns.Count - 1
            col_tot = col_tot + DataGridView1.Columns(i).Width
        Next
        col_tot_new = col_tot

        form_width = Me.Width
        form_height = Me.Height
        grid_width = DataGridView1.Width
        grid_height = DataGridView1.Height

    End Sub

    Private Sub Menu_Previous_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Previous.Click
        ' show previous row's file in editor

        If curr_row = 0 Then
            MsgBox("at beginning of grid")
            Exit Sub
        End If
        curr_row = curr_row - 1
        ' Uses the same half-page rule as Menu_next, scrolling up.
        If curr_row > (DataGridView1.DisplayedRowCount(False) / 2) And _
        curr_row <= DataGridView1.RowCount - (DataGridView1.DisplayedRowCount(False) / 2) Then
            DataGridView1.FirstDisplayedScrollingRowIndex = DataGridView1.FirstDisplayedScrollingRowIndex - 1
        End If

        show_editor()

    End Sub


    Private Sub DataGridView1_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellEnter
        ' Columns 17 and beyond leave the lookup position alone, so marking a row does not move
        ' it.
        If e.ColumnIndex >= 17 Then
            Exit Sub
        End If
        curr_col = e.ColumnIndex
        curr_row = e.RowIndex

        last_col = curr_col

        curr_cell = DataGridView1.CurrentCell

    End Sub

    Sub form2_init()

        prev_col_lookup = -1
        prev_row_lookup = -1

    End Sub

    Private Sub Form2_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize

    End Sub

    Private Sub SaveCurrentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveCurrentToolStripMenuItem.Click

        Dim i As Integer
        Dim s As String
        If MsgBox("Confirm Save Current Grid Settings", vbYesNo) = vbYes Then
            ' Each value is zero-padded to 5 digits and comma-separated, which matches the fixed
            ' offsets Form2_Load reads.
            s = Format(Me.Height, "00000")
            s = s & "," & Format(Me.Width, "00000")
            For i = 0 To DataGridView1.Columns.Count - 1
                s = s & "," & Format(DataGridView1.Columns(i).Width, "00000")
            Next
            My.Settings.gridsizing = s
            My.Settings.Save()
        End If

    End Sub


    Private Sub RestoreDefaultToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreDefaultToolStripMenuItem.Click
        If MsgBox("Confirm Restore Default Grid Settings when next grid is opened", vbYesNo) = vbYes Then
            ' An empty string makes Form2_Load keep the designer sizes.
            My.Settings.gridsizing = ""
            My.Settings.Save()
        End If
    End Sub

    ''' <summary>
    ''' col17_resize_off is -1 while SizeChanged sets column 17's width and 0 otherwise. col_tot is
    ''' the load-time total column width, and col_tot_new is the current total.
    ''' </summary>
    Dim col17_resize_off, col_tot_new, col_tot As Integer

    Private Sub DataGridView1_ColumnWidthChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles DataGridView1.ColumnWidthChanged
        Dim i As Integer
        ' Skips width changes made by SizeChanged itself, so they neither resize the grid nor
        ' alter the base width.
        If col17_resize_off = -1 Then
            Exit Sub
        End If
        ' A user resize of column 17 becomes its new base width.
        If e.Column.DisplayIndex = 17 Then
            col17_width = DataGridView1.Columns(17).Width
        End If
        col_tot_new = 0
        For i = 0 To DataGridView1.Columns.Count - 1
            col_tot_new = col_tot_new + DataGridView1.Columns(i).Width
        Next
        ' The grid changes by the change in total column width since load: a base grid of 700 with
        ' columns widened by 50 gives 750.
        DataGridView1.Width = grid_width + col_tot_new - col_tot

    End Sub

    Private Sub Form2_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        col17_resize_off = -1
        ' Column 17 takes the form width gained beyond what wider columns already use. With a base
        ' form of 800, unchanged columns and a column 17 base of 100, a width of 900 gives 200 and
        ' a width of 750 gives 100.
        If form_width > 0 Then
            If Me.Width > col_tot_new + form_width - col_tot Then
                DataGridView1.Columns(17).Width = col17_width + Me.Width - form_width - (col_tot_new - col_tot)
            Else
                DataGridView1.Columns(17).Width = col17_width
            End If
        End If
        col17_resize_off = 0
    End Sub
 
    Private Sub SubReportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubReportToolStripMenuItem.Click
        Dim i As Integer
        Dim s As String = ""
        Dim prev_grp_id As String = ""
        Dim curr_grp As String = ""
        Dim grp_id As String = ""
        Dim id As String = ""

        If DataGridView1.Rows.Count = 0 Then
            Exit Sub
        End If
        ' Only rows marked dark red in column 17 contribute, and they are read in grid order.
        For i = 0 To DataGridView1.Rows.Count - 1
            If DataGridView1.Rows(i).Cells(17).Style.ForeColor = Color.DarkRed Then

                ' Any column 0 value other than drop, clip or vert counts as horz.
                Select Case DataGridView1.Rows(i).Cells(0).Value
                    Case "drop"
                        grp_id = "drop"
                    Case "clip"
                        grp_id = "clip"
                    Case "vert"
                        grp_id = "vert"
                    Case Else
                        grp_id = "horz"
                End Select
                id = DataGridView1.Rows(i).Cells(3).Value
                If id = "" Then
                    id = DataGridView1.Rows(i).Cells(11).Value
                End If

                ' Strips up to two leading zeros: "001234" becomes "1234" and "012345" becomes
                ' "12345".
                If Mid(id, 1, 2) = "00" Then
                    id = Mid(id, 3, 4)
                ElseIf Mid(id, 1, 1) = "0" Then
                    id = Mid(id, 2, 5)
                End If
            
                ' A new group starts whenever the category differs from the previous marked row,
                ' so a category can appear twice. Groups are joined with "; ".
                If curr_grp <> grp_id Then
                    If curr_grp <> "" Then
                        s = s & "; "
                    End If
                    curr_grp = grp_id
                    ' Column 17's value, minus its last four characters, appears before the id and
                    ' again only when it changes within a group. For example, two drop rows with
                    ' "ABCDWXYZ" and ids 12 and 34 give "drop ABCD 12, 34".
                    prev_grp_id = DataGridView1.Rows(i).Cells(17).Value
                    s = s & curr_grp & " " & Mid(prev_grp_id, 1, Len(prev_grp_id) - 4) & " " & id
                Else
                    If prev_grp_id = DataGridView1.Rows(i).Cells(17).Value Then
                        s = s & ", " & id
                    Else
                        prev_grp_id = DataGridView1.Rows(i).Cells(17).Value
                        s = s & ", " & Mid(prev_grp_id, 1, Len(prev_grp_id) - 4) & " " & id
                    End If
                End If

            End If
        Next

        ' The file is written only when a name is set, and it is overwritten even when no rows are
        ' marked.
        If My.Settings.subreportfile > "" Then
            Try
                System.IO.File.WriteAllText(My.Settings.subreportfile, s)
            Catch ex As Exception
                MsgBox("could not write to file: " + My.Settings.subreportfile)
            End Try
        Else
            MsgBox("must first enter sub report output filename on options window")
        End If

    End Sub

End Class
