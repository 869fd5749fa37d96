''' <summary>CaldeRa.exe /s and /p: Form1 started through Module1.Main.</summary>
Public Class Form1Tests

    <Fact>
    Public Sub RunStartsOneOfTheSaversThatConfigfileNames()
        Using home As New TestHome()
            For Each name As String In {"first", "second", "other1", "other2", "other3", "other4"}
                home.Saver(name)
            Next
            home.WriteData("configfile", "first,second,")
            For i As Integer = 1 To 3
                home.Run("/s")
            Next
            Assert.Equal(6, home.SaverLog().Length)
            Assert.All(home.SaverLog(), Sub(line) Assert.Contains(line, {"first ", "first  ended", "second ", "second  ended"}))
        End Using
    End Sub

    <Fact>
    Public Sub RunFallsBackToAnySaverOfThePicturesFolder()
        Using home As New TestHome()
            ' This program's own file, with its mixed-case name, logs "CaldeRa" if it is started.
            home.Saver("CaldeRa")
            home.Saver("only")
            ' No configfile: any .scr of the Pictures folder but CaldeRa.scr.
            For i As Integer = 1 To 3
                home.Run("/s")
            Next
            Assert.Equal({"only ", "only  ended", "only ", "only  ended", "only ", "only  ended"}, home.SaverLog())
            ' A configfile whose saver is gone falls back the same way.
            File.Delete(Path.Combine(home.Home, "log"))
            home.WriteData("configfile", "gone,")
            home.Run("")
            Assert.Equal({"only ", "only  ended"}, home.SaverLog())
        End Using
    End Sub

    <Fact>
    Public Sub PreviewShowsInsideTheWindowItIsGiven()
        Using home As New TestHome(), host As New FormRun(Function() New Form With {
                .StartPosition = FormStartPosition.Manual, .Location = New Point(400, 300),
                .FormBorderStyle = FormBorderStyle.None, .Size = New Size(200, 150), .BackColor = Color.White})
            Using preview As Process = home.Start("/p " & host.Read(Function() host.Form.Handle.ToInt32()))
                ' Form1's random colours never reach 255, so white left in the window means no preview.
                host.WaitUntil(Function() Not preview.HasExited AndAlso host.ShowsOtherThan(host.Form, Color.White), "the preview shows")
                Thread.Sleep(1000)
                Assert.False(preview.HasExited)
                preview.Kill()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub WallpaperIsHandedOnAfterTheSaverUnlessSwitchedOffOrWalletPhoto()
        Using home As New TestHome()
            home.Saver("plain")
            home.Saver("WalletPhotoScreenSaver")
            Dim pictures As String = home.Picture("one.png", 30, 20) & "," & home.Picture("two.png", 20, 30)
            home.WriteData("configfile", "plain,")
            ' As the settings dialog writes it: no comma after the last picture. Every picture comes up.
            home.WriteData("wallpaper", "1," & pictures)
            Dim widthsShown As New HashSet(Of Integer)
            For i As Integer = 1 To 20
                Assert.Contains("SystemParametersInfo: wallpaper " & home.Home & "/.config\ixveren\WalletphotoScreenSaver\wp.bmp", home.Run("/s"))
                ' GDI+ maps no backslashes, so the picture lands in HOME under that one file name.
                Using wallpaper As New Bitmap(New DirectoryInfo(home.Home).GetFiles("*wp.bmp").Single().FullName)
                    widthsShown.Add(wallpaper.Width)
                End Using
                If widthsShown.Count = 2 Then Exit For
            Next
            Assert.Equal({20, 30}, widthsShown.OrderBy(Function(w) w))

            home.WriteData("wallpaper", "0," & pictures)
            Assert.DoesNotContain("SystemParametersInfo", home.Run("/s"))

            home.WriteData("wallpaper", "1," & pictures)
            home.WriteData("configfile", "WalletPhotoScreenSaver,")
            Assert.DoesNotContain("SystemParametersInfo", home.Run("/s"))
        End Using
    End Sub

End Class
