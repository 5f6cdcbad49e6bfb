''' <summary>
''' Runs the program's forms on one thread, as its own UI thread would, answers its message boxes,
''' sets its command line and makes the .wav files the tests feed it.
''' </summary>
Module helpers

    Private ui_thread As Threading.Thread
    Private ui_jobs As New Concurrent.BlockingCollection(Of Action)
    ''' <summary>
    ''' The text of every message box the program showed, in order, and the button that answers it.
    ''' </summary>
    Public messages As New List(Of String)
    Public dialog_answer As DialogResult = DialogResult.Yes

    Function forms() As WindowsApplication1.My.MyProject.MyForms
        Return WindowsApplication1.My.MyProject.Forms
    End Function

    Function settings() As WindowsApplication1.My.MySettings
        Return WindowsApplication1.My.MySettings.Default
    End Function

    ''' <summary>
    ''' Documents\DigiFlawFinder, where the program writes its reports, grids and logs.
    ''' </summary>
    Function dff_folder(Optional sub_folder As String = "") As String
        Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "DigiFlawFinder", sub_folder)
    End Function

    ''' <summary>
    ''' Runs job on the UI thread with the program's state reset, and hands back its failure.
    ''' </summary>
    Sub on_ui(job As Action)
        Dim failure As Exception = Nothing
        Dim done As New Threading.ManualResetEventSlim()
        If ui_thread Is Nothing Then
            ui_thread = New Threading.Thread(AddressOf ui_loop)
            ui_thread.IsBackground = True
            ui_thread.SetApartmentState(Threading.ApartmentState.STA)
            ui_thread.Start()
        End If
        ui_jobs.Add(Sub()
                        Try
                            reset_program()
                            job()
                        Catch ex As Exception
                            failure = ex
                        End Try
                        done.Set()
                    End Sub)
        done.Wait()
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    Private Sub ui_loop()
        Dim answerer As New Timer()
        answerer.Interval = 20
        AddHandler answerer.Tick, AddressOf answer_dialogs
        answerer.Start()
        For Each job As Action In ui_jobs.GetConsumingEnumerable()
            job()
        Next
    End Sub

    ''' <summary>
    ''' Closes each modal box the program opens with dialog_answer, noting its text.
    ''' </summary>
    Private Sub answer_dialogs(sender As Object, e As EventArgs)
        Dim text_field As FieldInfo
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.Modal Then
                text_field = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                messages.Add(If(text_field Is Nothing, f.Text, text_field.GetValue(f)))
                f.DialogResult = dialog_answer
            End If
        Next
    End Sub

    Private Sub reset_program()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Close()
        Next
        set_args()
        settings().Reset()
        messages.Clear()
        dialog_answer = DialogResult.Yes
        cmdline_folder_last = 0
        cancel_find = 0
        If IO.Directory.Exists(dff_folder()) Then IO.Directory.Delete(dff_folder(), True)
    End Sub

    ''' <summary>
    ''' Gives the program the command line it reads through My.Application.CommandLineArgs.
    ''' </summary>
    Sub set_args(ParamArray args() As String)
        GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .SetValue(WindowsApplication1.My.MyProject.Application, New ObjectModel.ReadOnlyCollection(Of String)(args))
    End Sub

    ''' <summary>
    ''' Lets the form's timers and posted events run for the given milliseconds.
    ''' </summary>
    Sub pump(milliseconds As Integer)
        Dim until As Date = Now.AddMilliseconds(milliseconds)
        Do While Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
    End Sub

    Sub call_private(target As Object, method_name As String, ParamArray args() As Object)
        target.GetType().GetMethod(method_name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
    End Sub

    ''' <summary>
    ''' Drops the paths onto Form1's file list, as dragging them there does.
    ''' </summary>
    Sub drop(ParamArray paths() As String)
        call_private(forms().Form1, "ListBox1_DragDrop", forms().Form1.ListBox1,
                     New DragEventArgs(New DataObject(DataFormats.FileDrop, paths), 0, 0, 0, DragDropEffects.Link, DragDropEffects.Link))
    End Sub

    ''' <summary>
    ''' A .bat for the command line: here an executable shell script running command.
    ''' </summary>
    Sub write_bat(path As String, command As String)
        IO.File.WriteAllText(path, "#!/bin/sh" & vbLf & command & vbLf)
        Process.Start("chmod", "+x " & path).WaitForExit()
    End Sub

    ''' <summary>
    ''' A new empty folder for one test's files.
    ''' </summary>
    Function scratch(name As String) As String
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "digiflawfinder-work", name)
        If IO.Directory.Exists(path) Then IO.Directory.Delete(path, True)
        IO.Directory.CreateDirectory(path)
        Return path
    End Function

    ''' <summary>
    ''' A 440 Hz tone of amplitude 10000 for the given number of frames.
    ''' </summary>
    Function tone(frames As Integer, Optional rate As Integer = 44100) As Integer()
        Dim s(frames - 1) As Integer
        Dim i As Integer
        For i = 0 To frames - 1
            s(i) = CInt(10000 * Math.Sin(2 * Math.PI * 440 * i / rate))
        Next
        Return s
    End Function

    ''' <summary>
    ''' Three seconds of tone at 44100 Hz with a known flaw of each kind: a drop of 20 zeros at
    ''' 1.1338 s, a clip of 5 samples at 1.3605 s, a 300-sample stretch held at 5000 +/- 2 at 0.7 s
    ''' and a one-sample spike at 2.5 s.
    ''' </summary>
    Function flawed() As Integer()
        Dim s() As Integer = tone(132300)
        Dim i As Integer
        For i = 30870 To 31169
            s(i) = 5000 + (i Mod 5) - 2
        Next
        For i = 50000 To 50019
            s(i) = 0
        Next
        For i = 60000 To 60004
            s(i) = 32767
        Next
        s(110250) = s(110250) + 15000
        Return s
    End Function

    Sub write_wav(path As String, left() As Integer, right() As Integer, Optional rate As Integer = 44100)
        Dim i As Integer
        Using w As New IO.BinaryWriter(IO.File.Create(path))
            w.Write("RIFF".ToCharArray())
            w.Write(36 + left.Length * 4)
            w.Write("WAVEfmt ".ToCharArray())
            w.Write(16)
            w.Write(CShort(1))
            w.Write(CShort(2))
            w.Write(rate)
            w.Write(rate * 4)
            w.Write(CShort(4))
            w.Write(CShort(16))
            w.Write("data".ToCharArray())
            w.Write(left.Length * 4)
            For i = 0 To left.Length - 1
                w.Write(CShort(left(i)))
                w.Write(CShort(right(i)))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Writes the same samples on both channels.
    ''' </summary>
    Function make_wav(folder As String, name As String, samples() As Integer, Optional rate As Integer = 44100) As String
        Dim path As String = IO.Path.Combine(folder, name)
        write_wav(path, samples, samples, rate)
        Return path
    End Function

    ''' <summary>
    ''' Puts the files in Form1's list and the title a folder or file pick would give.
    ''' </summary>
    Sub choose(title As String, ParamArray files() As String)
        Dim f As String
        forms().Form1.Show()
        forms().Form1.ListBox1.Items.Clear()
        For Each f In files
            forms().Form1.ListBox1.Items.Add(f)
        Next
        forms().Form1.Text = "DigiFlawFinder: " & title
    End Sub

    ''' <summary>
    ''' The lines of the grid file that find_flaws wrote, each split into its 22 fields.
    ''' </summary>
    Function grid_rows(name As String) As List(Of String())
        Return IO.File.ReadAllLines(IO.Path.Combine(dff_folder("grid"), name & ".txt")).Select(Function(l) l.Split(Chr(9))).ToList()
    End Function

End Module
