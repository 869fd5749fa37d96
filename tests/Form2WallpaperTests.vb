Imports System.Reflection

''' <summary>The settings dialog's wallpaper page.</summary>
Public Class Form2WallpaperTests

    Private Shared Function Lists(dialog As FormRun) As String()()
        Return dialog.Read(Function()
                               Dim f As Form2 = CType(dialog.Form, Form2)
                               ' The two lists run in parallel: ListBox2 shows file names and
                               ' ListBox4 holds full paths at the same index.
                               Return {f.ListBox2.Items.Cast(Of String)().ToArray(), f.ListBox4.Items.Cast(Of String)().ToArray()}
                           End Function)
    End Function

    ''' <summary>
    ''' Clicks Add and picks the files in Mono's file dialog, opened in their folder: their names typed
    ''' into its file name box, then Open.
    ''' </summary>
    Private Shared Sub Add(dialog As FormRun, ParamArray files() As String)
        Dim picker As OpenFileDialog = CType(dialog.Form, Form2).OpenFileDialog1
        ' The picker opens in the first file's folder, so every file passed must be in that same
        ' folder.
        picker.InitialDirectory = Path.GetDirectoryName(files(0))
        ' Each call reads the private field anew, because the picker's inner form exists only once
        ' the picker is open.
        Dim part As Func(Of String, Object) = Function(name) GetType(FileDialog).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(picker)
        ' The click is posted because the picker blocks the form's thread until it closes.
        dialog.Post(Sub() CType(dialog.Form, Form2).Button4.PerformClick())
        dialog.WaitUntil(Function() part("form") IsNot Nothing AndAlso CType(part("form"), Form).Visible, "the file dialog shows")
        dialog.Act(Sub()
                       ' Each path is quoted and the paths are joined with spaces, so a path
                       ' containing a space stays one name.
                       CType(part("fileNameComboBox"), ComboBox).Text = String.Join(" ", files.Select(Function(f) """" & f & """"))
                       CType(part("openSaveButton"), Button).PerformClick()
                   End Sub)
        ' The test waits for the picker to close, so both lists are filled when Add returns.
        dialog.WaitUntil(Function() Not CType(part("form"), Form).Visible, "the file dialog closes")
    End Sub

    Private Shared Function OpenWallpaperPage() As FormRun
        Dim dialog As New FormRun(Function() New Form2())
        ' Sets SelectedIndex directly, which raises no Click on the tab control.
        dialog.Act(Sub() CType(dialog.Form, Form2).TabControl1.SelectedIndex = 1)
        Return dialog
    End Function

    <Fact>
    Public Sub OpeningLoadsTheFlagAndThePictures()
        Using home As New TestHome()
            Dim a As String = home.Picture("a.png", 4, 4), b As String = home.Picture("b.png", 4, 4)
            ' The wallpaper file holds the flag, then the picture paths, all separated by commas.
            home.WriteData("wallpaper", "1," & a & "," & b)
            Using dialog As FormRun = OpenWallpaperPage()
                Assert.True(dialog.Read(Function() CType(dialog.Form, Form2).CheckBox1.Checked))
                ' Both lists keep the order of the file.
                Assert.Equal({New String() {"a.png", "b.png"}, New String() {a, b}}, Lists(dialog))
            End Using
            ' A flag of 0 leaves the box unchecked.
            home.WriteData("wallpaper", "0," & a)
            Using dialog As FormRun = OpenWallpaperPage()
                Assert.False(dialog.Read(Function() CType(dialog.Form, Form2).CheckBox1.Checked))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AddRemoveAndClearKeepBothListsInStepAndAddUsable()
        Using home As New TestHome()
            Dim a As String = home.Picture("a.png", 4, 4), b As String = home.Picture("b.png", 4, 4), c As String = home.Picture("c.png", 4, 4)
            Using dialog As FormRun = OpenWallpaperPage()
                Dim page As Form2 = CType(dialog.Form, Form2)
                ' Three pictures are picked in one go.
                Add(dialog, a, b, c)
                Assert.Equal({New String() {"a.png", "b.png", "c.png"}, New String() {a, b, c}}, Lists(dialog))

                dialog.Act(Sub()
                               page.ListBox2.SetSelected(0, True)
                               ' ListBox2 allows several entries to be selected, so entries 0 and
                               ' 2 are selected together.
                               page.ListBox2.SetSelected(2, True)
                           End Sub)
                Assert.True(dialog.Read(Function() page.Button7.Enabled))
                dialog.Act(Sub() page.Button7.PerformClick())
                ' The same entries leave both lists, so only b is left in each.
                Assert.Equal({New String() {"b.png"}, New String() {b}}, Lists(dialog))
                Assert.True(dialog.Read(Function() page.Button4.Enabled), "Add is disabled after Remove")
                Assert.False(dialog.Read(Function() page.Button7.Enabled), "Remove is enabled with nothing selected")

                ' Button8 clears both lists.
                dialog.Act(Sub() page.Button8.PerformClick())
                Assert.Equal({New String() {}, New String() {}}, Lists(dialog))
                ' Add still works after a clear.
                Add(dialog, c)
                Assert.Equal({New String() {"c.png"}, New String() {c}}, Lists(dialog))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ChoosingAPictureShowsItWithItsLongerSideAt165()
        Using home As New TestHome()
            ' Three entries: 330 by 220, 100 by 200, and a path that was never created.
            home.WriteData("wallpaper", "1," & home.Picture("wide.png", 330, 220) & "," & home.Picture("tall.png", 100, 200) & "," & Path.Combine(home.Pictures, "gone.png"))
            Using dialog As FormRun = OpenWallpaperPage()
                Dim page As Form2 = CType(dialog.Form, Form2)
                ' The selection is cleared first so that only entry i is selected. The function
                ' returns Size.Empty while PictureBox2 is hidden.
                Dim choose As Func(Of Integer, Size) = Function(i)
                                                           dialog.Act(Sub()
                                                                          page.ListBox2.ClearSelected()
                                                                          page.ListBox2.SelectedIndex = i
                                                                      End Sub)
                                                           Return dialog.Read(Function() If(page.PictureBox2.Visible, page.PictureBox2.Size, Size.Empty))
                                                       End Function
                ' Scaling 330 by 220 so that its longer side is 165 uses a factor of 0.5, giving
                ' 165 by 110.
                Assert.Equal(New Size(165, 110), choose(0))
                ' Scaling 100 by 200 to 165 uses a factor of 0.825, giving a width of 82.5, shown
                ' as 82.
                Assert.Equal(New Size(82, 165), choose(1))
                ' A missing file hides the picture box.
                Assert.Equal(Size.Empty, choose(2))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub OkWritesTheWallpaperFileThatRunReads()
        Using home As New TestHome()
            Dim a As String = home.Picture("a.png", 4, 4), b As String = home.Picture("b.png", 4, 4)
            home.Saver("plain")
            home.WriteData("wallpaper", "0," & a & "," & b)
            Using dialog As FormRun = OpenWallpaperPage()
                dialog.Act(Sub() CType(dialog.Form, Form2).CheckBox1.Checked = True)
                dialog.Post(Sub() CType(dialog.Form, Form2).Button6.PerformClick())
                Assert.True(dialog.Ended())
            End Using
            ' The flag becomes 1, and the paths follow with no comma after the last one.
            Assert.Equal("1," & a & "," & b, home.ReadData("wallpaper"))
            ' A run with /s reads this file and sets the wallpaper, which it logs on standard
            ' error.
            Assert.Contains("SystemParametersInfo: wallpaper", home.Run("/s"))
        End Using
    End Sub

End Class
