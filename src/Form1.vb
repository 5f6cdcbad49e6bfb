Public Class Form1
    Dim form_width As Integer
    Dim form_height As Integer
    Dim listbox_height As Integer
    Dim listbox_width As Integer
    Dim form_loaded As Integer
    Dim qt As String = """" ' quote char
    Private Sub clr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clr.Click
        'clear all
        clr_click_sub()
    End Sub
    Private Sub loadgrid()
        make_directory("grid")
        Dim gridfile As String
        Dim openFileDialog1 As New OpenFileDialog()
        openFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\DigiFlawFinder\grid"
        openFileDialog1.Filter = "txt files (*.txt)|*.txt"
        openFileDialog1.FilterIndex = 2
        openFileDialog1.RestoreDirectory = True

        If openFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            gridfile = openFileDialog1.FileName
            Try
                load_grid_from_file(gridfile)
            Catch Ex As Exception
                MessageBox.Show("Cannot read file from disk. Original error: " & Ex.Message)
            Finally
            End Try
        End If

        ' Shown whether or not a grid file was chosen or loaded.
        Form2.Show()

    End Sub
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Sets cancel_find to the same cancel value that cancel_Click uses, so closing the window
        ' counts as a cancel.
        cancel_find = -1

    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        tab_char = Chr(9)
        new_line_char = vbCrLf
        display_listbox_cnt()
        form_height = Me.Height
        form_width = Me.Width
        listbox_height = ListBox1.Height
        listbox_width = ListBox1.Width
        ' Set last, after the starting sizes are stored. Form1_SizeChanged ignores resizes until
        ' then, because the baseline sizes would still be zero.
        form_loaded = -1
        have_one_directory = 0
        Me.Text = "DigiFlawFinder" ' remove version
        cancel_find = 0 ' reset the cancel variable

        initial_listbox2()


        'here handle the command line
        'arguments longer than 4 characters are folders, a .txt file or a .bat file
        '-nc keeps the window open after the command line selections are processed
        '-sp or -sfw spawns a new instance of DigiFlawFinder and then closes this one
        cmdline_no_close = 0        'close the window after the command line selections are processed
        cmdline_spawn = 0           'spawn a new instance of DigiFlawFinder and then immediately close
        cmdline_txt = ""            'txt command line option
        cmdline_bat = ""            'bat command line option
        cmdline_folder_last = 0     'keep track of how many directories were entered on the command line


        Dim command_line_prefix As String
        command_line_prefix = "-nc"
        For Each arg As String In My.Application.CommandLineArgs
            If (Len(arg) > 4) Then ' directory, .bat or .txt
                ' Only arguments longer than 4 characters are passed on, each wrapped in quotes so
                ' paths with spaces stay whole; trailing backslashes are doubled so the closing quote
                ' is not escaped. The prefix starts with -nc and leaves out -sp and -sfw, so the
                ' spawned copy stays open and does not spawn again.
                command_line_prefix = command_line_prefix & " " & qt & arg & Mid(arg, Len(arg.TrimEnd("\"c)) + 1) & qt ' keep the relevant command line options 
                ' Takes the last 4 characters. The argument is longer than 4 here, so the start
                ' position is at least 2.
                Select Case Mid(arg, Len(arg) - 3, 4)
                    Case ".txt"
                        cmdline_txt = arg
                    Case ".bat"
                        cmdline_bat = arg
                    Case Else
                        cmdline_folder_last = cmdline_folder_last + 1
                End Select
            Else ' 4 characters or less
                Select Case arg
                    Case "-nc"
                        cmdline_no_close = -1
                    Case "-sp", "-sfw"
                        cmdline_spawn = -1
                    Case Else
                        cmdline_folder_last = cmdline_folder_last + 1
                End Select
            End If

        Next
        ' Only folder arguments start the unattended run; a .txt or .bat alone leaves the form
        ' idle. The controls stay disabled until Timer1_Tick turns them back on.
        If cmdline_folder_last > 0 Then
            cancel.Enabled = True
            GroupBox1.Enabled = False
            ListBox1.Enabled = False
            findflaws.Enabled = False
            ' The 1 ms timer lets Load finish and the form appear before cmdline_process runs in
            ' Timer1_Tick.
            Timer1.Enabled = True
        End If

        ' handle spawn 
        If cmdline_spawn = -1 Then
            Dim ncs As New ProcessStartInfo(Application.ExecutablePath)
            ncs.Arguments = command_line_prefix
            System.Diagnostics.Process.Start(ncs)
            ' This instance closes right after starting the copy, which does the work.
            Me.Close()
        End If


    End Sub
    ''' <summary>
    ''' Works only on a sorted list, where equal names sit next to each other; every caller runs
    ''' sort_listbox first. Names must match exactly to count as duplicates. An empty list leaves
    ''' the loop at once.
    ''' </summary>
    Public Sub remove_listbox_duplicates() ' remove rows from ListBox1 which contain duplicate filenames
        Dim li As Integer
        Dim prev_fn As String
        Dim cur_fn As String
        prev_fn = ""
        li = 0
        While li <= ListBox1.Items.Count - 1
            If li = 0 Then
                prev_fn = ListBox1.Items.Item(li).ToString
                li = li + 1
            Else
                cur_fn = ListBox1.Items.Item(li).ToString
                If cur_fn = prev_fn Then
                    ListBox1.Items.RemoveAt(li)
                    ' don't advance the row index because the next item moved into this row
                Else
                    prev_fn = ListBox1.Items.Item(li).ToString
                    li = li + 1
                End If
            End If
        End While
        display_listbox_cnt()
    End Sub
    Private Sub clr_sel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clr_sel.Click
        ' clear the selected files
        Dim n As Integer
        n = ListBox1.SelectedItems.Count - 1
        ' Removes the last selected row on each pass and re-reads the count, because each removal
        ' shrinks the selection. Removing the highest index leaves the lower selected indices in
        ' place. The loop ends when nothing is selected (n = -1).
        While n <> -1
            ListBox1.Items.RemoveAt(ListBox1.SelectedIndices(n))
            n = ListBox1.SelectedItems.Count - 1
        End While
        ProgressBar1.Value = 0
        display_listbox_cnt()

        If ListBox1.Items.Count = 0 Then
            have_one_directory = 0
            Me.Text = "DigiFlawFinder" ' remove version
        Else
            ' A "(d)" title from a single folder is kept while rows are removed; only a file-based
            ' title is rebuilt from the new first row.
            If have_one_directory = 0 Then
                Me.Text = "DigiFlawFinder: " & file_shorten_1(ListBox1.Items.Item(0).ToString) & " (f)" ' remove version
            End If
        End If

    End Sub

    Private Sub get_wavs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles get_wavs.Click
        'define vars
        Dim OpenFileDialog1 As New OpenFileDialog()
        Dim FolderBrowserDialog1 As New FolderBrowserDialog
        Dim j As Integer ' file load counter
        Dim fname As String
        Dim ext As String ' file extension


        j = 0
        If ListBox2.SelectedIndex = -1 Then
            OpenFileDialog1.InitialDirectory = 0
        Else
            If ListBox2.Items.Item(ListBox2.SelectedIndex).ToString = "" Then
                OpenFileDialog1.InitialDirectory = 0
            Else
                OpenFileDialog1.InitialDirectory = ListBox2.Items.Item(ListBox2.SelectedIndex).ToString ' start from the saved directory


            End If
        End If
        OpenFileDialog1.Filter = "wav files (*.wav)|*.wav"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.Multiselect = True

        ' select from the dialog box
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' this is a file read routine
            Try
                For Each fname In OpenFileDialog1.FileNames
                    ext = Mid(fname, Len(fname) - 4 + 1, 4)
                    If ext = ".wav" Then
                        ListBox1.Items.Add(fname) ' make filename list
                        j = j + 1 ' find if any files were actually loaded
                    End If
                Next

            Catch Ex As Exception

            End Try
        End If
        If j > 0 Then
            sort_listbox()
            remove_listbox_duplicates()
            ' Picking files always gives a file title "(f)", even when the list was empty before.
            have_one_directory = 0
            Me.Text = "DigiFlawFinder: " & file_shorten_1(ListBox1.Items.Item(0).ToString) & " (f)" ' remove version
        End If

    End Sub

    Private Sub get_folder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles get_folder.Click

        'define vars
        Dim FolderBrowserDialog1 As New FolderBrowserDialog
        Dim j As Integer ' file load counter
        Dim lc_before As Integer
        Dim directry As String
        Dim file_example As String
        Dim cur_dir As String


        j = 0
        lc_before = ListBox1.Items.Count
        directry = ""
        'control folder selection behavior from where it orginates from
        If ListBox2.SelectedIndex = -1 Then
            FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.Desktop
        Else
            If ListBox2.Items.Item(ListBox2.SelectedIndex).ToString = "" Then
                FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.Desktop
            Else
                FolderBrowserDialog1.SelectedPath = ListBox2.Items.Item(ListBox2.SelectedIndex).ToString ' start from the saved directory
            End If
        End If
        'if do not have a previously selected getwave folder location then use the start folder location

        ' select from the dialog box
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' this is a file read routine
            directry = FolderBrowserDialog1.SelectedPath


            ' check the rootfolder first
            Try
                ' Only the chosen folder and its direct subfolders are searched, not deeper
                ' levels. A subfolder that cannot be read is skipped by its own Try and does not
                ' stop the rest.
                For Each file_example In My.Computer.FileSystem.GetFiles(directry)
                    ' Only a lowercase ".wav" ending is accepted.
                    If Mid(file_example, Len(file_example) - 4 + 1, 4) = ".wav" Then
                        ListBox1.Items.Add(file_example) ' make filename list
                        j = j + 1 ' find if any files were actually loaded
                    End If
                Next
            Catch ex As Exception

            End Try
            ' check the subfolders:
            Try
                For Each cur_dir In My.Computer.FileSystem.GetDirectories(directry)
                    Try
                        For Each file_example In My.Computer.FileSystem.GetFiles(cur_dir)
                            If Mid(file_example, Len(file_example) - 4 + 1, 4) = ".wav" Then
                                ListBox1.Items.Add(file_example) ' make filename list
                                j = j + 1 ' find any files were actually loaded
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception

            End Try

        End If
        If j > 0 Then
            sort_listbox()
            remove_listbox_duplicates()

            ' The folder title is used only when this folder filled an empty list. Otherwise the
            ' title comes from the first sorted file.
            If lc_before = 0 Then
                ' the list was empty before this folder was added so shorten the directory
                have_one_directory = -1
                Me.Text = "DigiFlawFinder: " & file_shorten(directry) & " (d)" ' remove version
            Else
                have_one_directory = 0
                Me.Text = "DigiFlawFinder: " & file_shorten_1(ListBox1.Items.Item(0).ToString) & " (f)" ' remove version
            End If
        End If
    End Sub
    Public Sub display_listbox_cnt()
        listbox_cnt.Text = Format(ListBox1.Items.Count, "0") & " wavs"
    End Sub


    Private Sub ListBox1_DragOver1(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListBox1.DragOver
        Try
            If e.Data.GetDataPresent("FileDrop") Then
                ' Link is the only effect offered, and only for file drops.
                e.Effect = DragDropEffects.Link
            Else
                e.Effect = DragDropEffects.None
            End If
        Catch
            ' do nothing
        End Try
    End Sub

    Private Sub ListBox1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListBox1.DragDrop
        Dim ext As String
        Dim num_files As Integer
        Dim num_folders_just_added As Integer
        Dim num_files_just_added As Integer
        Dim m_lc_before As Integer
        Dim directry As String
        Dim file_example As String
        Dim cur_dir As String

        num_files = 0 ' files found
        num_folders_just_added = 0 ' folders dropped
        num_files_just_added = 0 ' single wav files dropped
        directry = ""
        m_lc_before = ListBox1.Items.Count

        If e.Data.GetDataPresent("FileDrop") Then
            Dim files() As String = CType(e.Data.GetData("FileDrop", True), String())

            For Each folder_path As String In files ' each dropped directory (branch) or file
                Try ' files in directory
                    ' GetFiles throws for a path that is a file, so a dropped file lands in the
                    ' Catch and is checked there as a single wav. Only paths that read as folders
                    ' count in num_folders_just_added.
                    For Each file_example In My.Computer.FileSystem.GetFiles(folder_path)
                        ext = Mid(file_example, Len(file_example) - 4 + 1, 4)
                        If ext = ".wav" Then
                            ListBox1.Items.Add(file_example) ' make filename list
                            num_files = num_files + 1
                        End If
                    Next
                    num_folders_just_added = num_folders_just_added + 1
                    directry = folder_path
                Catch ex As Exception
                    ' see if this is a file
                    ext = Mid(folder_path, Len(folder_path) - 4 + 1, 4)
                    If ext = ".wav" Then
                        ListBox1.Items.Add(folder_path) ' make filename list
                        num_files = num_files + 1
                        num_files_just_added = num_files_just_added + 1
                    End If

                End Try


                ' check the subfolders:
                Try
                    ' For a dropped file GetDirectories also throws, and that error is ignored
                    ' here.
                    For Each cur_dir In My.Computer.FileSystem.GetDirectories(folder_path)
                        Try
                            For Each file_example In My.Computer.FileSystem.GetFiles(cur_dir)
                                ext = Mid(file_example, Len(file_example) - 4 + 1, 4)
                                If ext = ".wav" Then
                                    ListBox1.Items.Add(file_example) ' make filename list
                                    num_files = num_files + 1
                                End If
                            Next
                        Catch ex As Exception

                        End Try
                    Next
                Catch ex As Exception

                End Try


            Next ' each folder or files
        End If ' drag over

        If num_files > 0 Then
            sort_listbox()
            remove_listbox_duplicates()
            ' The directory title is used only when exactly one folder and no loose files are
            ' dropped into an empty list; directry then holds that folder.
            If m_lc_before = 0 And num_folders_just_added = 1 And num_files_just_added = 0 Then
                ' if the listbox was originally empty and only one directory (branch) and no single files were dropped...
                ' this is the one where the directory shortening occurs
                have_one_directory = -1
                Me.Text = "DigiFlawFinder: " & file_shorten(directry) & " (d)" ' remove version
            Else
                have_one_directory = 0
                Me.Text = "DigiFlawFinder: " & file_shorten_1(ListBox1.Items.Item(0).ToString) & " (f)" ' remove version
            End If
        End If ' if num_files > 0
    End Sub

    Private Sub Form1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' this is a mess don't expect it to sort out minimized or maximized settings
        If form_loaded = -1 Then ' only run this avter completed loading
            ' The list box grows or shrinks by the same amount as the form. For example, a form
            ' stored at 800 wide and now 900 wide turns a 713-wide list box into an 813-wide one.
            ListBox1.Width = listbox_width + Me.Width - form_width
            ListBox1.Height = listbox_height + Me.Height - form_height
        End If
    End Sub

    Private Sub findflaws_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles findflaws.Click
        ' find_flaws runs on the UI thread. The input controls are disabled before it starts and
        ' re-enabled after it returns.
        cancel.Enabled = True
        GroupBox1.Enabled = False
        ListBox1.Enabled = False
        findflaws.Enabled = False
        set_title_to_working()
        find_flaws()

        GroupBox1.Enabled = True
        ListBox1.Enabled = True
        findflaws.Enabled = True
        cancel.Enabled = False
        ' Reset so the next find does not start already cancelled.
        cancel_find = 0
        set_title_from_working()


      
    End Sub

    Private Sub cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancel.Click
        ' what happens when user clicks cancel
        If MsgBox("Confirm Cancel Find", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            cancel_find = -1
            cancel.Enabled = False
            set_title_from_working()
        End If

    End Sub

    ''' <summary>
    ''' Copies the names out, sorts them with Array.Sort and refills the list. With an empty list
    ''' last_index is -1, so the array is empty and both loops are skipped. Any selection in
    ''' ListBox1 is lost because the items are cleared.
    ''' </summary>
    Public Sub sort_listbox()
        ' sort the listbox
        Dim last_index As Integer ' last row of the listbox
        Dim y As Integer 'counter
        Dim x As Integer ' counter
        Dim TempItem() As String ' temp string array

        ' copy items from list box into the array
        last_index = ListBox1.Items.Count - 1
        ReDim TempItem(last_index)
        For y = 0 To last_index
            TempItem(y) = ListBox1.Items.Item(y).ToString
        Next

        ' sort
        Array.Sort(TempItem)
        ListBox1.Items.Clear()

        ' write new data back 
        For x = 0 To last_index
            ListBox1.Items.Add(TempItem(x))
        Next
    End Sub
    Private Sub AboutDigiFlawFinderToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AboutDigiFlawFinderToolStripMenuItem.Click
        AboutBox1.Show()
    End Sub

    Private Sub OptionsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles OptionsToolStripMenuItem.Click
        Options_form.Show()
    End Sub

    Private Sub OpenGridToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles OpenGridToolStripMenuItem.Click
        loadgrid()
    End Sub

    Private Sub OpenHtmlToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles OpenHtmlToolStripMenuItem.Click
        make_directory("html")
        Dim strFileName As String
        Dim openFileDialog1 As New OpenFileDialog()
        openFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\DigiFlawFinder\html"
        openFileDialog1.Filter = "html files (*.html)|*.html"
        openFileDialog1.FilterIndex = 2
        openFileDialog1.RestoreDirectory = True

        If openFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            strFileName = openFileDialog1.FileName
            Try

                System.Diagnostics.Process.Start(strFileName)
            Catch Ex As Exception
                MessageBox.Show("Cannot read file from disk. Original error: " & Ex.Message)
            Finally
            End Try
        End If

    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub ShowGridToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ShowGridToolStripMenuItem.Click
        Form2.Show()
        Form2.Activate()
    End Sub
    Public Sub initial_listbox2()
        ' adds folder selections (up to three) to listbox 2 (the previous getwav folders)

        ListBox2.Items.Clear()
        ' The > "" comparison is true for any non-empty setting. At most three saved folders are
        ' listed.
        If My.Settings.getwavfolder1 > "" Then
            ListBox2.Items.Add(My.Settings.getwavfolder1)
        End If
        If My.Settings.getwavfolder2 > "" Then
            ListBox2.Items.Add(My.Settings.getwavfolder2)
        End If
        If My.Settings.getwavfolder3 > "" Then
            ListBox2.Items.Add(My.Settings.getwavfolder3)
        End If
        If ListBox2.Items.Count > 0 Then
            ' The first saved folder is selected so Get Wavs and Get Folder start from it.
            ListBox2.SelectedIndex = 0
        End If
    End Sub

   
    Private Sub DocumentationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DocumentationToolStripMenuItem.Click
        Dim file As String

        ' A network-deployed copy keeps its resources in the deployment data directory, not next
        ' to the executable.
        If My.Application.IsNetworkDeployed Then
            ' Late bound, so this handler also compiles where System.Deployment has no
            ' ApplicationDeployment (Mono); it is only reached on a network-deployed copy.
            file = System.IO.Path.Combine(CObj(My.Application).Deployment.DataDirectory, "Resources\DigiFlawFinder.html")
        Else
            file = System.IO.Path.Combine(Application.StartupPath, "Resources\DigiFlawFinder.html")
        End If

        Try
            System.Diagnostics.Process.Start(file) ' should open up in the default windows browser
        Catch Ex As Exception
            MsgBox("cannot find file: " & file & " - try online")
        End Try
    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Turned off first so the command line selections are processed only once.
        Timer1.Enabled = False
        cmdline_process() ' process the selections if any from the command line entry
        cancel.Enabled = False
        set_title_from_working()
        GroupBox1.Enabled = True
        ListBox1.Enabled = True
        findflaws.Enabled = True
        cancel_find = 0
        ' Without -nc the form closes as soon as the command line work is done.
        If cmdline_no_close = 0 Then
            Me.Close()
        End If

    End Sub
    Public Sub clr_click_sub()
        'clear everything sub... used for the command line as well as anytime the user wants to
        ListBox1.Items.Clear()
        ProgressBar1.Value = 0
        display_listbox_cnt()
        have_one_directory = 0
        Me.Text = "DigiFlawFinder" ' remove version
    End Sub
    Public Sub set_title_to_working()
        ' " - working" is 10 characters, so Mid reads the last 10 of the title. Mid raises an
        ' error when its start is below 1, so the title must be at least 10 characters long; every
        ' title set in this form is.
        If Mid(Me.Text, Len(Me.Text) - 9, 10) <> " - working" Then
            ' Checked first so repeated calls do not stack the suffix.
            Me.Text = Me.Text & " - working"
        End If

    End Sub
    Public Sub set_title_from_working()
        If Mid(Me.Text, Len(Me.Text) - 9, 10) = " - working" Then
            Me.Text = Mid(Me.Text, 1, Len(Me.Text) - 10)
        End If

    End Sub
End Class
