''' <summary>The settings dialog (/c): its savers page, OK, Cancel and close.</summary>
Public Class Form2SaversTests

    ''' <summary>
    ''' Returns the list's entries as they are shown, which are display names rather than file
    ''' names.
    ''' </summary>
    Private Shared Function Items(dialog As FormRun) As String()
        Return dialog.Read(Function() CType(dialog.Form, Form2).CheckedListBox1.Items.Cast(Of String)().ToArray())
    End Function

    Private Shared Sub Check(dialog As FormRun, ParamArray names() As String)
        dialog.Act(Sub()
                       Dim list As CheckedListBox = CType(dialog.Form, Form2).CheckedListBox1
                       For Each name As String In names
                           ' Each item is found by its display text, so callers pass names such as
                           ' "Wallet Photo Screen Saver".
                           list.SetItemChecked(list.Items.IndexOf(name), True)
                       Next
                   End Sub)
    End Sub

    Private Shared Sub Choose(dialog As FormRun, name As String)
        ' Setting SelectedItem raises the selection change, which copies and previews the saver,
        ' as the later tests show.
        dialog.Act(Sub() CType(dialog.Form, Form2).CheckedListBox1.SelectedItem = name)
    End Sub

    <Fact>
    Public Sub OpeningListsTheSaversWithDisplayNamesAndChecksTheSavedOnes()
        Using home As New TestHome()
            home.Saver("plain")
            home.Saver("My.Saver")
            home.Saver("WalletPhotoScreenSaver")
            ' The Pictures folder holds a plain name, a dotted name, a run-together name, this
            ' program's own file as CaldeRa.scr, and a png.
            File.Copy(TestHome.Exe, Path.Combine(home.Pictures, "CaldeRa.scr"))
            home.Picture("photo.png", 4, 4)
            home.WriteData("configfile", "plain,WalletPhotoScreenSaver,")
            Using dialog As New FormRun(Function() New Form2())
                Dim shown() As String = Items(dialog)
                ' The dialog has three pages: savers, wallpaper and registration.
                Assert.Equal(3, dialog.Read(Function() CType(dialog.Form, Form2).TabControl1.TabPages.Count))
                Assert.Contains("plain", shown)
                Assert.Contains("My.Saver", shown)
                ' The run-together file name is shown split into words, while the dotted name is
                ' kept as it is.
                Assert.Contains("Wallet Photo Screen Saver", shown)
                Assert.DoesNotContain("WalletPhotoScreenSaver", shown)
                Assert.DoesNotContain("CaldeRa", shown)
                ' The program's own .scr and any file that is not a .scr are left out of the list.
                Assert.DoesNotContain("photo", shown)
                ' configfile stores file names, yet the entries are checked under their display
                ' names, in list order.
                Assert.Equal({"plain", "Wallet Photo Screen Saver"}, dialog.Read(Function() CType(dialog.Form, Form2).CheckedListBox1.CheckedItems.Cast(Of String)().ToArray()))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub OkSavesAndEndsCancelAndCloseEndWithoutSavingAllDeleteTheCopies()
        Using home As New TestHome()
            home.Saver("plain")
            home.Saver("WalletPhotoScreenSaver")
            ' An .exe in the data folder stands for a copy of a chosen saver; every way of ending
            ' the dialog must delete it.
            Dim copy As String = Path.Combine(home.Data, "left over.exe")

            File.WriteAllText(copy, "")
            Using dialog As New FormRun(Function() New Form2())
                Check(dialog, "plain", "Wallet Photo Screen Saver")
                ' Post is used because OK ends the run, and a waiting Invoke could be left hanging
                ' on a thread that is closing.
                dialog.Post(Sub() CType(dialog.Form, Form2).Button6.PerformClick())
                Assert.True(dialog.Ended(), "OK did not end the program")
            End Using
            ' Checked savers are written back as file names, each one followed by a comma.
            Assert.Equal("plain,WalletPhotoScreenSaver,", home.ReadData("configfile"))
            ' OK writes the wallpaper file even though the wallpaper page was never touched.
            Assert.True(File.Exists(Path.Combine(home.Data, "wallpaper")))
            Assert.False(File.Exists(copy))

            ' Cancel (Button5) and closing the window run the same checks. Each case checks only
            ' "plain", so an unchanged configfile shows that nothing was saved.
            For Each ending As Action(Of Form2) In {Sub(f As Form2) f.Button5.PerformClick(), Sub(f As Form2) f.Close()}
                File.WriteAllText(copy, "")
                Using dialog As New FormRun(Function() New Form2())
                    Check(dialog, "plain")
                    dialog.Post(Sub() ending(CType(dialog.Form, Form2)))
                    Assert.True(dialog.Ended(), "Cancel or close did not end the program")
                End Using
                Assert.Equal("plain,WalletPhotoScreenSaver,", home.ReadData("configfile"))
                Assert.False(File.Exists(copy))
            Next

            ' With nothing checked, OK empties configfile.
            Using dialog As New FormRun(Function() New Form2())
                ' Items 0 and 1 are the two savers, both checked from configfile.
                dialog.Act(Sub() CType(dialog.Form, Form2).CheckedListBox1.SetItemChecked(0, False))
                dialog.Act(Sub() CType(dialog.Form, Form2).CheckedListBox1.SetItemChecked(1, False))
                dialog.Post(Sub() CType(dialog.Form, Form2).Button6.PerformClick())
                Assert.True(dialog.Ended())
            End Using
            ' With nothing checked, the file is empty, with no comma.
            Assert.Equal("", home.ReadData("configfile"))
        End Using
    End Sub

    <Fact>
    Public Sub TestRunsTheSaverListsItsFiguresAndThenPreviewsAgain()
        Using home As New TestHome()
            home.Saver("s")
            Using dialog As New FormRun(Function() New Form2())
                Choose(dialog, "s")
                ' Choosing a saver starts its preview with /p before any button is pressed.
                dialog.WaitUntil(Function() home.SaverLog().Contains("s /p"), "the preview starts")
                ' Test (Button1) runs the saver with /s and waits for it to end, blocking the
                ' form's thread, so the click is posted.
                dialog.Post(Sub() CType(dialog.Form, Form2).Button1.PerformClick())
                dialog.WaitUntil(Function() home.SaverLog().Length = 4, "the preview starts again")
                ' The /s run ends before /p shows up again, so the preview restarts only after the
                ' test run is over.
                Assert.Equal({"s /p", "s /s", "s /s ended", "s /p"}, home.SaverLog())
                ' lstMemoryData lists figures of the run, among them the arguments it was given.
                Assert.Contains("Arguments: /s", dialog.Read(Function() CType(dialog.Form, Form2).lstMemoryData.Items.Cast(Of String)().ToArray()))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SettingsRunsTheSaverWithCAndShowsTheDialogAgainOnceItEnds()
        Using home As New TestHome()
            home.Saver("s")
            Using dialog As New FormRun(Function() New Form2())
                Choose(dialog, "s")
                dialog.WaitUntil(Function() home.SaverLog().Contains("s /p"), "the preview starts")
                ' Settings (Button2) runs the chosen saver with /c.
                dialog.Post(Sub() CType(dialog.Form, Form2).Button2.PerformClick())
                dialog.WaitUntil(Function() home.SaverLog().Length = 4, "the preview starts again")
                Assert.Equal({"s /p", "s /c", "s /c ended", "s /p"}, home.SaverLog())
                ' After the saver ends, the form and the list are usable again.
                Assert.True(dialog.Read(Function() dialog.Form.Enabled AndAlso CType(dialog.Form, Form2).CheckedListBox1.Enabled))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AListedSaverWithoutItsFileLeavesTheDialogWorking()
        Using home As New TestHome()
            home.Saver("s")
            Using dialog As New FormRun(Function() New Form2())
                ' "Screen Saver 2" is in the list although only "s" has a file in Pictures.
                Choose(dialog, "Screen Saver 2")
                dialog.Act(Sub() CType(dialog.Form, Form2).Button1.PerformClick())
                ' Test and then version info on the missing file both return to the test rather
                ' than blocking.
                dialog.Act(Sub() CType(dialog.Form, Form2).Button3.PerformClick())
                ' The dialog is given two seconds in which it must not end.
                Assert.False(dialog.Ended(2), "the dialog ended")
                Choose(dialog, "s")
                ' A real saver chosen afterwards still previews.
                dialog.WaitUntil(Function() home.SaverLog().Contains("s /p"), "the preview starts")
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ChoosingASaverCopiesItAndPreviewsItInPanel1()
        Using home As New TestHome()
            File.Copy(TestHome.Exe, Path.Combine(home.Pictures, "Copied.scr"))
            Using dialog As New FormRun(Function() New Form2())
                Choose(dialog, "Copied")
                ' Choosing a saver copies it into the data folder as an .exe with the same base
                ' name.
                Assert.True(File.Exists(Path.Combine(home.Data, "Copied.exe")))
                Dim panel As Panel = CType(dialog.Form, Form2).Panel1
                ' Any sampled pixel other than black is taken as the preview having drawn into
                ' Panel1.
                dialog.WaitUntil(Function() dialog.ShowsOtherThan(panel, Color.Black), "the preview shows in Panel1")
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub VersionInfoShowsTheChosenCopysVersion()
        Using home As New TestHome()
            File.Copy(TestHome.Exe, Path.Combine(home.Pictures, "Copied.scr"))
            Using dialog As New FormRun(Function() New Form2())
                Choose(dialog, "Copied")
                ' Version info (Button3) reads the chosen copy. The copy is the built program, so
                ' its ProductName and FileVersion are the ones expected.
                dialog.Act(Sub() CType(dialog.Form, Form2).Button3.PerformClick())
                Dim version As FileVersionInfo = FileVersionInfo.GetVersionInfo(TestHome.Exe)
                Assert.Equal(version.ProductName, dialog.Read(Function() CType(dialog.Form, Form2).TextBox1.Text))
                ' CObj makes Assert.Contains compare against the items as objects.
                Assert.Contains(CObj(version.FileVersion), dialog.Read(Function() CType(dialog.Form, Form2).ListBox1.Items.Cast(Of Object)().ToArray()))
            End Using
        End Using
    End Sub

End Class
