Imports System.Reflection

''' <summary>The settings dialog's trial check and registration page. No code from the key tables is entered.</summary>
Public Class Form2RegistrationTests

    ''' <summary>
    ''' Returns the text of Label4, where the dialog shows both the trial messages and the
    ''' product-code messages; it is read through Read so that the control is touched only on the
    ''' form's own thread.
    ''' </summary>
    Private Shared Function Message(dialog As FormRun) As String
        Return dialog.Read(Function() CType(dialog.Form, Form2).Label4.Text)
    End Function

    ''' <summary>
    ''' Selects page 2, the registration page, and then fills the four code boxes in order. Boxes
    ''' after the last given part keep their text. Each assignment raises that box's TextChanged
    ''' event, which is how the dialog moves focus and enables Button10, as the next tests check.
    ''' </summary>
    Private Shared Sub Type(dialog As FormRun, ParamArray parts() As String)
        dialog.Act(Sub()
                       Dim f As Form2 = CType(dialog.Form, Form2)
                       f.TabControl1.SelectedIndex = 2
                       Dim boxes() As TextBox = {f.TextBox3, f.TextBox4, f.TextBox5, f.TextBox6}
                       For i As Integer = 0 To parts.Length - 1
                           boxes(i).Text = parts(i)
                       Next
                   End Sub)
    End Sub

    <Fact>
    Public Sub TrialRecordsItsFirstDayThenCountsDown()
        Using home As New TestHome()
            ' This dialog is opened and closed with no assertion; it exists only to make the
            ' dialog write trialstart as the day of the year, a comma, then the year.
            Using dialog As New FormRun(Function() New Form2())
            End Using
            Assert.Equal(Date.Now.DayOfYear & "," & Date.Now.Year, home.ReadData("trialstart"))
            Using dialog As New FormRun(Function() New Form2())
                ' Opened on the day the trial started, so all 15 days remain.
                Assert.Equal("You have 15 days left on this trial period.", Message(dialog))
            End Using
            ' Moving the start back 15 days leaves no whole day, and the dialog words that as the
            ' last day.
            home.WriteData("trialstart", Date.Now.DayOfYear - 15 & "," & Date.Now.Year)
            Using dialog As New FormRun(Function() New Form2())
                Assert.Equal("This is your last day left on this trial period.", Message(dialog))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub PastFifteenDaysTheWallpaperIsSwitchedOffAndItsTabLocked()
        Using home As New TestHome()
            home.WriteData("wallpaper", "1," & home.Picture("a.png", 4, 4))
            ' Two starts past the trial: 16 days back in this year, and a day of last year. The
            ' check must therefore count across a year change as well as within one year.
            For Each start As String In {Date.Now.DayOfYear - 16 & "," & Date.Now.Year, "300," & Date.Now.Year - 1}
                home.WriteData("trialstart", start)
                Using dialog As New FormRun(Function() New Form2())
                    Dim f As Form2 = CType(dialog.Form, Form2)
                    Assert.StartsWith("This trial", Message(dialog))
                    ' The box stays unchecked even though the wallpaper file's flag is 1.
                    Assert.False(dialog.Read(Function() f.CheckBox1.Checked))
                    ' A click on the wallpaper tab.
                    dialog.Act(Sub()
                                   f.TabControl1.SelectedIndex = 1
                                   ' OnClick is protected on Control, so it is invoked through
                                   ' reflection to raise the tab control's Click as a user's click
                                   ' would. Setting SelectedIndex alone raises no Click.
                                   GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.TabControl1, {EventArgs.Empty})
                               End Sub)
                    ' The handler moves the selection from page 1 on to page 2, so the wallpaper
                    ' page cannot be kept open.
                    Assert.Equal(2, dialog.Read(Function() f.TabControl1.SelectedIndex))
                End Using
            Next
        End Using
    End Sub

    <Fact>
    Public Sub EachBoxMovesOnAtFiveAndCheckWaitsForAllFour()
        Using home As New TestHome(), dialog As New FormRun(Function() New Form2())
            Dim f As Form2 = CType(dialog.Form, Form2)
            ' Five characters in TextBox3 move focus on to TextBox4.
            Type(dialog, "ABCDE")
            Assert.Same(f.TextBox4, dialog.Read(Function() f.ActiveControl))
            Type(dialog, "ABCDE", "FGHIJ", "KLMNO")
            Assert.Same(f.TextBox6, dialog.Read(Function() f.ActiveControl))
            ' Check stays disabled while TextBox6 is still empty.
            Assert.False(dialog.Read(Function() f.Button10.Enabled))
            Type(dialog, "ABCDE", "FGHIJ", "KLMNO", "PQRST")
            Assert.True(dialog.Read(Function() f.Button10.Enabled))
            ' Shortening only TextBox3 to four characters disables Check again, so every box's
            ' length counts, not just the one last typed in.
            Type(dialog, "ABCD")
            Assert.False(dialog.Read(Function() f.Button10.Enabled))
        End Using
    End Sub

    <Fact>
    Public Sub WrongCodesAreRefusedAndTheThirdRefusalEndsTheProgram()
        Using home As New TestHome(), dialog As New FormRun(Function() New Form2())
            Dim f As Form2 = CType(dialog.Form, Form2)
            ' F and T have key tables with no entry; # has no table at all.
            For Each code As String In {"FAAAA", "TAAAA"}
                Type(dialog, code, "BBBBB", "CCCCC", "DDDDD")
                dialog.Act(Sub() f.Button10.PerformClick())
                Assert.Equal("Your Product Code was not confirmed! Please try again.", Message(dialog))
                ' Each refusal empties all four boxes.
                Assert.Equal("", dialog.Read(Function() f.TextBox3.Text & f.TextBox4.Text & f.TextBox5.Text & f.TextBox6.Text))
            Next
            Type(dialog, "#AAAA", "BBBBB", "CCCCC", "DDDDD")
            ' The third refusal shows a modal message box, which blocks the form's thread. Post is
            ' used so the test can go on and watch for a second open form.
            dialog.Post(Sub() f.Button10.PerformClick())
            Dim box As Form = Nothing
            dialog.WaitUntil(Function()
                                 box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(o) o IsNot f)
                                 Return box IsNot Nothing AndAlso box.Visible
                             End Function, "the message box shows")
            Assert.Equal("Activation has been unsuccessful. This program will exit! Open it back up to try again.", Message(dialog))
            ' The label already shows the exit text, but the program does not end while the box is
            ' open.
            Assert.False(dialog.Ended(1))
            ' The box is closed on its own thread, which lets the click handler go on and end the
            ' run.
            box.Invoke(Sub() box.Close())
            Assert.True(dialog.Ended(), "the third refusal did not end the program")
            ' A failed activation leaves no productcode file behind.
            Assert.False(File.Exists(Path.Combine(home.Data, "productcode")))
        End Using
    End Sub

End Class
