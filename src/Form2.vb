' Lists the .scr files of one folder and, when one is picked, copies it as an .exe into a working
' folder and runs it as a preview inside Panel1, from where buttons run it full-screen or open its
' settings. One saver process at a time is tracked in objProcess, and each launch first kills the
' previous one. Three timers bring the preview back after a run, re-enable the list and delete the
' previous copy. The checked savers and a list of wallpaper image paths are read from two
' comma-separated files at load and written back on exit. Exiting through either button or by
' closing the window deletes every .exe in the working folder, retrying on a timer, before the
' application ends.
Imports System.Text.RegularExpressions

Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' path is the working folder that holds the .exe copies and the two config files; picturesPath
    ''' is the folder scanned for .scr files; oldFileName names the previous copy that Timer3
    ''' deletes.
    ''' </summary>
    Private path, picturesPath, oldFileName As String
    ''' <summary>
    ''' The single saver process being tracked; every launch replaces it, and Kill calls on it sit
    ''' in empty Catch blocks because it may be Nothing or already ended.
    ''' </summary>
    Private objProcess As System.Diagnostics.Process
    ''' <summary>
    ''' Name of the current copy: the real saver name from GetFileName, then with .exe appended once
    ''' the copy is made.
    ''' </summary>
    Private fileName As String
    ''' <summary>
    ''' Parallel arrays: showNames(i) is the label shown in the list for the saver file named
    ''' realNames(i). Every loop over them reads indexes 0 through 10, so both need at least 11
    ''' entries.
    ''' </summary>
    Private showNames(), realNames() As String
    ''' <summary>
    ''' Lists the .scr files in p by name without extension, skipping CaldeRa.scr.
    ''' </summary>
    Private Sub SetFileList(ByVal p As String)
        Dim scrName As String = "CaldeRa.scr"
        Dim di As System.IO.DirectoryInfo
        Dim fia() As System.IO.FileInfo
        Dim fi As System.IO.FileInfo
        Dim tmp As String

        di = New System.IO.DirectoryInfo(p)
        fia = di.GetFiles()

        For Each fi In fia
            If fi.Extension = ".scr" And Not fi.Name.Equals(scrName) Then
                tmp = fi.Name
                ' Cuts at the last dot, so "Ocean.Waves.scr" lists as "Ocean.Waves".
                tmp = tmp.Substring(0, tmp.LastIndexOf("."))
                CheckedListBox1.Items.Add(tmp)
            End If
        Next
    End Sub
    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The file list must be filled before ReadConfigFile, which swaps in display labels and
        ' checks items already present.
        SetFileList(picturesPath)
        ReadConfigFile()
        Check_License()

    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            ' Ends the running preview so the full-screen run is the only instance.
            objProcess.Kill()
        Catch
        End Try
        ' ShellandWait blocks this thread until the saver exits, so Timer2 only ticks afterwards,
        ' finds HasExited and restarts the preview.
        Timer2.Enabled = True
        ' /s runs the saver full-screen.
        ShellandWait(path + "\" + fileName, "/s")
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            objProcess.Kill()
        Catch
        End Try
        ' /c opens the saver's settings dialog; this also blocks until it closes.
        ShellandWait(path + "\" + fileName, "/c")

        ' Timer1 then polls until no process with the saver's name is left and calls ShowMe.
        Timer1.Enabled = True
    End Sub
    Private Sub CheckedListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckedListBox1.SelectedIndexChanged
        ' The list stays disabled until Timer3's next tick, so a second pick cannot start while
        ' the copy and launch are under way.
        CheckedListBox1.Enabled = False
        Try
            objProcess.Kill()
        Catch
        End Try

        ' Maps a display label back to the real file name, e.g. a label equal to showNames(3)
        ' yields realNames(3).
        fileName = GetFileName()

        Try
            ' The saver runs from an .exe copy in the working folder; a failed copy, such as when
            ' the copy already exists, is ignored and whatever file is there is run.
            System.IO.File.Copy(picturesPath + "\" + fileName + ".scr", path + "\" + fileName + ".exe")
        Catch
        End Try

        fileName = fileName + ".exe"

        Button1.Enabled = True
        Button2.Enabled = True
        startMini()

        ' Timer3 deletes the previous copy and re-enables the list on its next tick.
        Timer3.Enabled = True
    End Sub
    ''' <summary>
    ''' Returns the selected label unchanged unless it equals one of showNames(0..10), in which case
    ''' the realNames entry at that index is returned.
    ''' </summary>
    Private Function GetFileName()
        Dim tmp As String
        Dim i As Integer

        tmp = CheckedListBox1.SelectedItem

        For i = 0 To 10
            If tmp.Equals(showNames(i)) Then
                tmp = realNames(i)
            End If
        Next
        Return tmp
    End Function
    Private Sub startMini()

        Try
            objProcess.Kill()
        Catch
        End Try
        ' /p followed by the panel's window handle asks the saver to draw its preview inside
        ' Panel1.
        StartProcess(path + "\" + fileName, "/p " & Panel1.Handle.ToInt32)
    End Sub
    ''' <summary>
    ''' Starts a saver without waiting, used for the preview. A failed Start leaves objProcess as
    ''' the unstarted object, and the Kill attempt after it is swallowed.
    ''' </summary>
    Public Sub StartProcess(ByVal ProcessPath As String, ByVal arg As String)
        Try
            objProcess.Kill()
        Catch
        End Try


        Try
            objProcess = New System.Diagnostics.Process()
            objProcess.StartInfo.FileName = ProcessPath
            objProcess.StartInfo.Arguments = arg
            objProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            objProcess.EnableRaisingEvents = True
            objProcess.Start()
        Catch
            Try
                objProcess.Kill()
            Catch
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Runs a saver, fills lstMemoryData with its figures, then blocks the UI thread until it
    ''' exits.
    ''' </summary>
    Public Sub ShellandWait(ByVal ProcessPath As String, ByVal arg As String)
        Try
            ' Callers kill the previous process before calling this; any throw here is ignored.
            objProcess.Close()
            objProcess.Kill()
        Catch
        End Try

        Try
            objProcess = New System.Diagnostics.Process()
            objProcess.StartInfo.FileName = ProcessPath
            objProcess.StartInfo.Arguments = arg
            objProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            objProcess.EnableRaisingEvents = True
            objProcess.Start()

            ' The figures are read just after Start, so they describe the saver at launch, not at
            ' exit.
            lstMemoryData.Items.Clear()
            With lstMemoryData
                .Items.Add("NonpagedSystemMemorySize: " & objProcess.NonpagedSystemMemorySize.ToString())
                .Items.Add("PagedMemorySize: " & objProcess.PagedMemorySize.ToString())
                .Items.Add("PagedSystemMemorySize: " & objProcess.PagedSystemMemorySize.ToString())
                .Items.Add("PeakPagedMemorySize: " & objProcess.PeakPagedMemorySize.ToString())
                .Items.Add("PeakVirtialMemorySize: " & objProcess.PeakVirtualMemorySize.ToString())
                .Items.Add("PeakWorkingSet: " & objProcess.PeakWorkingSet.ToString())
                .Items.Add("PrivateMemorySize: " & objProcess.PrivateMemorySize.ToString())
                .Items.Add("PrivilegedProcessorTime: " & objProcess.PrivilegedProcessorTime.ToString())
                .Items.Add("TotalProcessorTime: " & objProcess.TotalProcessorTime.ToString())
                .Items.Add("UserProcessorTime: " & objProcess.UserProcessorTime.ToString())
                .Items.Add("VirtualMemorySize: " & objProcess.VirtualMemorySize.ToString())
                .Items.Add("WorkingSet: " & objProcess.WorkingSet.ToString())
                .Items.Add("Arguments: " & objProcess.StartInfo.Arguments.ToString())
                .Items.Add("Id: " & objProcess.Id)
                .Items.Add("Responding: " & objProcess.Responding)
                .Items.Add("HasExited: " & objProcess.HasExited)
                .Items.Add("HasExited: " & objProcess.HandleCount)


            End With

            ' Appends the same set of figures a second time.
            getMemoryData()
            ' Blocks until the screensaver ends, and leaves the process open for Timer2 to read
            ' HasExited. Any failure, including reading the figures, is swallowed.
            objProcess.WaitForExit()

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Brings the form back after a settings run: setting and clearing TopMost raises it above
    ''' other windows without keeping it on top, then the list and preview come back.
    ''' </summary>
    Private Sub ShowMe()
        Timer1.Enabled = False
        Me.Enabled = True
        Me.Focus()
        Me.TopMost = True
        Me.TopMost = False
        CheckedListBox1.Enabled = True
        startMini()

    End Sub
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' GetProcessesByName takes a name without extension, so "Ocean.exe" is searched as
        ' "Ocean".
        Dim p As String = System.IO.Path.GetFileNameWithoutExtension(fileName)

        Dim ps() As Process
        ps = System.Diagnostics.Process.GetProcessesByName(p)
        ' Waits until every instance with that name is gone, not just objProcess.
        If ps.Length <= 0 Then
            Timer1.Enabled = False
            ShowMe()
        End If

    End Sub
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick

        Try
            ' Restarts the preview once the full-screen run ends, then stops itself; until then
            ' each tick does nothing.
            If objProcess.HasExited Then
                startMini()
                Timer2.Enabled = False
            End If
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Deletes the previous copy after a new one is chosen. On the first pick oldFileName is
    ''' Nothing, so the path is the folder itself and File.Exists is False.
    ''' </summary>
    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick

        If System.IO.File.Exists(path + "\" + oldFileName) Then
            Try
                ' The old saver was killed just before, so its file may still be locked; a failed
                ' delete is not retried here, but CleanUp removes every .exe on exit.
                System.IO.File.Delete(path + "\" + oldFileName)
                CheckedListBox1.Enabled = True
                oldFileName = fileName
                Timer3.Enabled = False
            Catch
            End Try
        End If

        ' Runs whatever the delete did, so a single tick always ends the timer and re-enables the
        ' list.
        CheckedListBox1.Enabled = True
        oldFileName = fileName
        Timer3.Enabled = False

    End Sub
    ''' <summary>
    ''' Loads saved state in two independent parts, each failing silently: the checked savers from
    ''' configfile, then the wallpaper flag and image list from wallpaper.
    ''' </summary>
    Private Sub ReadConfigFile()
        Dim s As String
        ' Replaces list entries spelled as real names with their display labels first, so saved
        ' real names must be matched back through realNames.
        LoadShowNames()

        Try
            Dim s_array() As String
            Dim sr As System.IO.StreamReader

            'Read configuration config file
            s = path + "\configfile"

            sr = New System.IO.StreamReader(s)
            'load into an appropriately sized array of string
            s_array = Regex.Split(sr.ReadToEnd(), ",")
            sr.Close()

            Dim tmp As String
            Dim i, h As Integer

            For i = 0 To s_array.Length - 1
                tmp = s_array(i)
                ' An entry is checked either by its own text or, when it is a real name, through
                ' its display label.
                If CheckedListBox1.Items.Contains(tmp) Then
                    h = CheckedListBox1.Items.IndexOf(tmp)
                    CheckedListBox1.SetItemChecked(h, True)
                End If

                For j As Integer = 0 To 10
                    If realNames(j).Equals(s_array(i)) AndAlso CheckedListBox1.Items.Contains(showNames(j)) Then
                        h = CheckedListBox1.Items.IndexOf(showNames(j))
                        CheckedListBox1.SetItemChecked(h, True)
                    End If
                Next


            Next

        Catch Exp As Exception

        End Try
        'Get Wallpaper 
        Try
            Dim s_array() As String = Nothing
            Dim line As String
            Dim sr As System.IO.StreamReader
            Dim i As Integer

            'Read Wallpaper config file
            s = path + "\wallpaper"

            sr = New System.IO.StreamReader(s)
            'load into an appropriately sized array of string
            s_array = Regex.Split(sr.ReadToEnd(), ",")
            sr.Close()

            ' The first field is the checkbox flag; an empty file gives "" and leaves it
            ' unchecked.
            If s_array(0).Equals("1") Then
                CheckBox1.Checked = True
            End If

            For i = 1 To s_array.Length
                line = s_array(i)
                ' Fields shorter than three characters are skipped rather than added as paths.
                If line.Length >= 3 Then
                    ' ListBox2 shows only the file name while ListBox4 keeps the full path at the
                    ' same index.
                    ListBox2.Items.Add(System.IO.Path.GetFileName(line))
                    ListBox4.Items.Add(line)
                End If
            Next


        Catch Exp As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes the same two files ReadConfigFile reads. Each checked label is mapped back to its
    ''' real name, e.g. a checked label equal to showNames(2) plus an unmapped "X" gives
    ''' realNames(2) followed by ",X,".
    ''' </summary>
    Private Sub SaveConfigFile()
        Dim CheckedFileNames As String
        Dim tmp As String

        If CheckedListBox1.CheckedIndices.Count >= 1 Then
            Try
                Dim s As String
                Dim tr As System.IO.TextWriter
                CheckedFileNames = ""
                For Each x As Integer In CheckedListBox1.CheckedIndices
                    tmp = CheckedListBox1.Items(x).ToString()
                    s = CheckedListBox1.Items(x).ToString()

                    For i As Integer = 0 To 10
                        If showNames(i).Equals(tmp) Then
                            s = realNames(i)
                        End If
                    Next

                    CheckedFileNames = CheckedFileNames + s + ","
                Next
                s = path + "\configfile"

                tr = New System.IO.StreamWriter(s, False)
                tr.Write(CheckedFileNames)
                tr.Close()

            Catch Exp As Exception
            End Try
        Else
            ' With nothing checked the file is emptied, so no item is checked at the next load.
            Try
                Dim s As String
                Dim tr As System.IO.TextWriter
                s = path + "\configfile"

                tr = New System.IO.StreamWriter(s, False)
                tr.Write("")
                tr.Close()

            Catch Exp As Exception

            End Try
        End If

        'Save Wallpaper
        Try
            Dim s As String
            Dim tr As System.IO.TextWriter
            Dim pd As String
            Dim i As Integer

            ' Format is the flag then the full paths, comma-separated: checked with two images
            ' gives "1,C:\a.jpg,C:\b.jpg".
            pd = "0,"
            If CheckBox1.Checked Then
                pd = "1,"
            End If

            tmp = pd
            If ListBox4.Items.Count <> 0 Then

                For i = 0 To ListBox4.Items.Count - 1
                    Dim plist As String = CType(ListBox4.Items(i), String)

                    tmp += plist + ","
                Next
                ' Drops the trailing comma after the last path.
                tmp = tmp.Substring(0, tmp.Length - 1)
            Else
                ' With no images the file is written empty, so the flag is not kept either.
                tmp = ""
            End If
            'then write it
            s = path + "\wallpaper"

            tr = New System.IO.StreamWriter(s, False)
            tr.Write(tmp)
            tr.Close()

        Catch Exp As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Appends the current process figures to lstMemoryData without clearing it; objProcess must
    ''' have been started, or the first read throws.
    ''' </summary>
    Public Sub getMemoryData()
        ' The figures are those of the saver ShellandWait started.
        With lstMemoryData
            .Items.Add("NonpagedSystemMemorySize: " & objProcess.NonpagedSystemMemorySize.ToString())
            .Items.Add("PagedMemorySize: " & objProcess.PagedMemorySize.ToString())
            .Items.Add("PagedSystemMemorySize: " & objProcess.PagedSystemMemorySize.ToString())
            .Items.Add("PeakPagedMemorySize: " & objProcess.PeakPagedMemorySize.ToString())
            .Items.Add("PeakVirtialMemorySize: " & objProcess.PeakVirtualMemorySize.ToString())
            .Items.Add("PeakWorkingSet: " & objProcess.PeakWorkingSet.ToString())
            .Items.Add("PrivateMemorySize: " & objProcess.PrivateMemorySize.ToString())
            .Items.Add("PrivilegedProcessorTime: " & objProcess.PrivilegedProcessorTime.ToString())
            .Items.Add("TotalProcessorTime: " & objProcess.TotalProcessorTime.ToString())
            .Items.Add("UserProcessorTime: " & objProcess.UserProcessorTime.ToString())
            .Items.Add("VirtualMemorySize: " & objProcess.VirtualMemorySize.ToString())
            .Items.Add("WorkingSet: " & objProcess.WorkingSet.ToString())
            .Items.Add("Arguments: " & objProcess.StartInfo.Arguments.ToString())
            .Items.Add(": " & objProcess.Id)
            .Items.Add(": " & objProcess.Responding)
            .Items.Add(": " & objProcess.HasExited)

        End With
    End Sub
    ''' <summary>
    ''' Exits without saving.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button5.Click
        Try
            objProcess.Kill()
        Catch
        End Try
        CleanUp()
    End Sub
    Private Sub Button6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button6.Click
        Try
            objProcess.Kill()
        Catch
        End Try

        ' Saves first, because CleanUp ends the application.
        SaveConfigFile()
        CleanUp()
    End Sub
    ''' <summary>
    ''' Ends the saver, deletes every .exe copy in the working folder and exits; if a delete throws,
    ''' CleanUp2 takes over.
    ''' </summary>
    Private Sub CleanUp()
        Try

            objProcess.Kill()
        Catch
        End Try

        ' Timer2 is moved from restarting the preview to retrying cleanup. Removing
        ' CleanUpAgain_Tick before adding it keeps a single subscription however many times
        ' CleanUp runs.
        RemoveHandler Timer2.Tick, AddressOf Timer2_Tick
        RemoveHandler Timer2.Tick, AddressOf CleanUpAgain_Tick
        AddHandler Timer2.Tick, AddressOf CleanUpAgain_Tick

        Try
            Dim di As System.IO.DirectoryInfo
            Dim fia() As System.IO.FileInfo
            Dim fi As System.IO.FileInfo

            di = New System.IO.DirectoryInfo(path + "\")
            fia = di.GetFiles()

            For Each fi In fia
                If fi.Extension = ".exe" Then
                    System.IO.File.Delete(path + "\" + fi.Name)
                End If
            Next

            ' Reached only when every delete succeeded.
            Application.Exit()
        Catch Exp As Exception
            CleanUp2()
        End Try
    End Sub
    ''' <summary>
    ''' Second attempt after a failed delete: the window is enabled and raised again, then the same
    ''' deletion runs, and if it throws again Timer2 keeps retrying. ShowMe also starts a preview,
    ''' which the Kill below ends before deleting.
    ''' </summary>
    Private Sub CleanUp2()
        ShowMe()
        Try
            objProcess.Kill()
        Catch
        End Try


        Try
            Dim di As System.IO.DirectoryInfo
            Dim fia() As System.IO.FileInfo
            Dim fi As System.IO.FileInfo

            di = New System.IO.DirectoryInfo(path + "\")
            fia = di.GetFiles()

            For Each fi In fia
                If fi.Extension = ".exe" Then
                    System.IO.File.Delete(path + "\" + fi.Name)
                End If
            Next

            Application.Exit()
        Catch Exp As Exception
            ' Retry cleanup every 400 ms. Each tick goes through CleanUpAgain_Tick back to CleanUp,
            ' and the window stays open until every copy is gone.
            Timer2.Interval = 400
            Timer2.Enabled = True
        End Try
    End Sub
    Private Sub Form2_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' This close is cancelled and the handler removed, so the program ends through
        ' Application.Exit in CleanUp or CleanUp2, after the copies are deleted.
        RemoveHandler Me.Closing, AddressOf Form2_Closing
        e.Cancel = True
        Try
            objProcess.Kill()
        Catch
        End Try

        CleanUp()

    End Sub
    ''' <summary>
    ''' Added to Timer2 by CleanUp; each tick runs the whole cleanup again.
    ''' </summary>
    Private Sub CleanUpAgain_Tick(ByVal sender As Object, ByVal e As EventArgs)
        CleanUp()
    End Sub
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        System.Diagnostics.Process.Start("http://www.screensaver-vendor.example")
    End Sub
    ''' <summary>
    ''' Removes every realNames entry present in the list and adds all eleven showNames labels,
    ''' whether or not a matching .scr file was found.
    ''' </summary>
    Private Sub LoadShowNames()
        For i As Integer = 0 To 10
            CheckedListBox1.Items.Remove(realNames(i))
        Next
        For j As Integer = 0 To 10
            CheckedListBox1.Items.Add(showNames(j))
        Next
    End Sub
    ''' <summary>
    ''' Shows the version resource of the current copy; with no saver chosen yet the lookup fails
    ''' and only ListBox1 is cleared.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ListBox1.Items.Clear()
        Dim fileVersion As FileVersionInfo
        Try
            fileVersion = System.Diagnostics.FileVersionInfo.GetVersionInfo(path & "\" & fileName)
        Catch
            Exit Sub
        End Try

        TextBox1.Text = fileVersion.ProductName
        TextBox2.Text = fileVersion.InternalName
        ListBox1.Items.Add(fileVersion.Comments)
        ListBox1.Items.Add(fileVersion.CompanyName)
        ListBox1.Items.Add(fileVersion.FileBuildPart)
        ListBox1.Items.Add(fileVersion.FileDescription)
        ListBox1.Items.Add(fileVersion.FileMajorPart)
        ListBox1.Items.Add(fileVersion.FileMinorPart)
        ListBox1.Items.Add(fileVersion.FileName)
        ListBox1.Items.Add(fileVersion.FilePrivatePart)
        ListBox1.Items.Add(fileVersion.FileVersion)
        ListBox1.Items.Add(fileVersion.InternalName)
        ListBox1.Items.Add(fileVersion.Language)
        ListBox1.Items.Add(fileVersion.LegalCopyright)
        ListBox1.Items.Add(fileVersion.LegalTrademarks)
        ListBox1.Items.Add(fileVersion.OriginalFilename)
        ListBox1.Items.Add(fileVersion.ProductName)
        ListBox1.Items.Add(fileVersion.ProductVersion)

    End Sub
    ''' <summary>
    ''' Adds each picked image to both lists at the same index, name in ListBox2 and full path in
    ''' ListBox4; errors are shown in a message box.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button4.Click
        Try
            OpenFileDialog1.Title = "MITENIX WalletPhotoScreenSaver Open File Chosser"
            OpenFileDialog1.Filter = "Image files (*.bmp,*.gif,*.jpg)|*.bmp;*.gif;*.jpg" & _
                "|Bitmaps (*.bmp)|*.bmp|Gif Images (*.gif)|*.gif|JPEG Images (*.jpg,*.jpeg)|*.jpg;*.jpeg" & _
                "|All files|*.*"
            If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim files() As String = OpenFileDialog1.FileNames

                For i As Integer = 0 To files.Length - 1
                    Dim line As String = files(i)
                    ListBox2.Items.Add(System.IO.Path.GetFileName(line))
                    ListBox4.Items.Add(line)
                Next

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Removes the selected images from both lists. Indices are collected and removed from highest
    ''' to lowest so the remaining ones stay valid: selections 1 and 3 give "3,1,", removing item 3
    ''' and then item 1.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim s As String
        Dim i, c As Integer
        Dim tmptxt As String
        Try

            While i < ListBox2.SelectedIndices.Count

                s = ListBox2.GetItemText(ListBox2.Items(ListBox2.SelectedIndices(i)))
                c = ListBox4.FindString(s)
                i += 1

            End While

            With ListBox2

                If .SelectedIndices.Count > 0 Then

                    For j As Integer = .SelectedIndices.Count - 1 To 0 Step -1
                        tmptxt = tmptxt + CStr(ListBox2.SelectedIndices(j)) + ","
                        .Items.RemoveAt(ListBox2.SelectedIndices(j))

                    Next

                End If

            End With


            CheckBox1.Text = tmptxt
            ' Applies the same index string to ListBox4 to keep it parallel with ListBox2.
            RemoveListItems(tmptxt, True)
            PictureBox2.Visible = False
            i = 0
            c = 0
            tmptxt = Nothing
            s = Nothing

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Removes the ListBox4 entries at each index in a comma-separated string. The string ends with
    ''' a comma, so the last split entry is empty and the loop stops before it; "3,1," removes 3
    ''' then 1.
    ''' </summary>
    Private Sub RemoveListItems(ByVal s As String, ByVal b As Boolean)


        Try
            Dim s_array() As String
            Dim i As Integer

            s_array = Regex.Split(s, ",")

            i = Convert.ToSingle(s_array(0))
            For j As Integer = 0 To s_array.Length - 2

                i = Convert.ToSingle((s_array(j)))
                ListBox4.Items.RemoveAt(i)

            Next

            s_array = Nothing
            i = 0
            b = False
            s = Nothing

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Previews the selected image scaled so its longer side is 165 pixels, keeping the aspect
    ''' ratio.
    ''' </summary>
    Private Sub ListBox2_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListBox2.SelectedIndexChanged
        Button7.Enabled = ListBox2.SelectedIndex >= 0
        Try
            Dim w, hx As Double

            PictureBox2.Height = 165 : PictureBox2.Width = 165
            Dim index As Integer = ListBox2.SelectedIndex
            ' A stored path that no longer exists hides the preview.
            If Not System.IO.File.Exists(CType(ListBox4.Items(index), String)) Then
                PictureBox2.Visible = False
                Exit Sub
            End If
            Dim b As Image = Image.FromFile(CType(ListBox4.Items(index), String))

            PictureBox2.Visible = True
            ' Landscape 330x200: w = 2 and height 100, giving 165x100. Portrait 200x330: hx = 2
            ' and width 100, giving 100x165.
            If b.Width > b.Height Then
                w = b.Width / 165
                hx = b.Height / w
                PictureBox2.Height = CType(hx, Integer)
            Else
                hx = b.Height / 165
                w = b.Width / hx
                PictureBox2.Width = CType(w, Integer)
            End If
            PictureBox2.Image = b
            PictureBox2.Refresh()

            w = Nothing : hx = Nothing : b = Nothing

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Clears both lists together so they stay parallel.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button8.Click
        ListBox2.Items.Clear()
        ListBox4.Items.Clear()
    End Sub
    ''' <summary>
    ''' When set, clicking the second tab moves the selection to the third.
    ''' </summary>
    Private locked As Boolean
    Private Sub TabControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.Click
        If locked AndAlso TabControl1.SelectedIndex = 1 Then TabControl1.SelectedIndex = 2
    End Sub
    Private Sub Button9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button9.Click
        Process.Start("https://license.ntitles.net/purchase.asp?m=YOUR_MERCHANT_ID&u=YOUR_PRODUCT_ID")

    End Sub

#Region " Windows Form Designer generated code "

    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents CheckedListBox1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents lstMemoryData As System.Windows.Forms.ListBox
    Friend WithEvents Process1 As System.Diagnostics.Process
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    ''' <summary>
    ''' Full image paths, kept index for index with the file names in ListBox2.
    ''' </summary>
    Friend WithEvents ListBox4 As System.Windows.Forms.ListBox


#End Region

End Class
