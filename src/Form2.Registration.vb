' Handles product-code entry and the trial period for the form. Four text boxes collect the code
' in five-character segments, and IsKeyGood sends the combined code to a checker chosen by its
' first character. Button10_Click then either calls Unlock, which writes the code to codePath and
' removes the trial file, or counts a failure; three failures end the program. Check_License
' creates the trial file on first run and otherwise hands off to TrialExpired, which reads the
' stored start date and reports the days left.
Imports System.Text.RegularExpressions
Imports System.IO

Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Path of the registration file; Unlock writes it only when it is absent, and if it exists
    ''' Check_License skips all trial handling.
    ''' </summary>
    Dim codePath As String
    ''' <summary>
    ''' Path of the trial-start file, holding "day,year" as written by Check_License and read back
    ''' by TrialExpired.
    ''' </summary>
    Dim codePath1 As String
    ''' <summary>
    ''' Failed-confirmation counter, raised only by Button10_Click, and never reset in this code.
    ''' </summary>
    Dim trys As Integer

    ''' <summary>
    ''' TextBox3 to TextBox6 hold the four code segments in order, Button10 submits them, and Label4
    ''' shows status messages.
    ''' </summary>
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label

    ''' <summary>
    ''' The attempt check runs after either branch, so the third consecutive rejection calls EndGame
    ''' right after the boxes are cleared.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Label4.Text = ""
        Cursor.Current = Cursors.WaitCursor
        If IsKeyGood() Then
            Unlock()
        Else
            Label4.Text = "Your Product Code was not confirmed! Please try again."
            TextBox3.Text = ""
            TextBox4.Text = ""
            TextBox5.Text = ""
            TextBox6.Text = ""
            trys += 1
            TextBox3.Focus()
        End If
        Cursor.Current = Cursors.Default
        If trys >= 3 Then EndGame()
    End Sub

    ''' <summary>
    ''' Does nothing if the registration file already exists. If writing fails, the catch reports
    ''' failure and leaves the inputs enabled, so the user can submit again.
    ''' </summary>
    Private Sub Unlock()
        If Not File.Exists(codePath) Then
            Try
                ' The stored text is the code as typed, not the upper-cased form that IsKeyGood
                ' validated.
                Dim registered As String = TextBox3.Text & TextBox4.Text & TextBox5.Text & TextBox6.Text
                Dim objWriter As New StreamWriter(codePath, False)
                objWriter.Write(registered)
                objWriter.Close()
                ' Removing the trial-start file after registering means a later Check_License
                ' finds neither a trial to expire nor a need to create one, because codePath now
                ' exists.
                If File.Exists(codePath1) Then File.Delete(codePath1)
                Label4.Text = "Your Product Code was confirmed CaldeRa is now unlocked."
                Label6.Text = "Thank you for purchasing CaldeRa from Fabrikam Software."
                TextBox3.Enabled = False
                TextBox4.Enabled = False
                TextBox5.Enabled = False
                TextBox6.Enabled = False
                Label6.Visible = False
                Button10.Enabled = False
                Button9.Enabled = False
            Catch ex As Exception
                Label4.Text = "Your Product Code could not be confirmed!"
            End Try
        End If
    End Sub

    ''' <summary>
    ''' First run without registration records today's day-of-year and year; any later run finds the
    ''' file and evaluates the trial. Write errors are swallowed, so a failed write leaves no trial
    ''' file and the next run tries again.
    ''' </summary>
    Private Sub Check_License()
        ' DayOfYear is turned into a string and implicitly converted back to Integer, so the value
        ' is unchanged (1 to 366).
        Dim currentDay As Integer = Date.Now.DayOfYear.ToString
        Dim currentYear As Integer = Date.Now.Year
        If Not File.Exists(codePath) Then
            If Not File.Exists(codePath1) Then
                Try
                    Dim str2 As String
                    str2 = currentDay & "," & currentYear
                    Dim objWriter As New StreamWriter(codePath1, False)
                    objWriter.Write(str2)
                    objWriter.Close()
                Catch ex As Exception
                End Try
            Else
                ' The Boolean that TrialExpired returns is ignored here; its effects come through
                ' Label4, CheckBox1 and locked.
                TrialExpired()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns whether the trial has ended and always writes a message to Label4. The trial lasts
    ''' 15 days after the start day, and the start day itself counts as day 0.
    ''' </summary>
    Private Function TrialExpired()
        Dim expired As Boolean = False
        Dim firstDay As Integer
        Dim currentDay As Integer = Date.Now.DayOfYear.ToString
        Dim infoMessage As String
        Dim firstYear As Integer
        Dim currentYear As Integer = Date.Now.Year
        If File.Exists(codePath1) Then
            Try
                Dim MyFile As String = codePath1
                Dim objReader As New StreamReader(MyFile)
                ' The file is expected to hold "day,year". If it is missing, malformed or
                ' unreadable, firstDay and firstYear stay 0 and the code falls through to the
                ' cross-year branch.
                Dim firstdayString() As String = Regex.Split(objReader.ReadToEnd(), ",")
                objReader.Close()
                firstDay = firstdayString(0)
                firstYear = firstdayString(1)
                MyFile = Nothing
                objReader = Nothing
                firstdayString = Nothing
            Catch ex As Exception
            End Try
        End If
        ' Example in the same year, starting on day 100: on day 110, 115 < 110 is false, so 5 days
        ' are left. On day 115, the countdown is 0 and the last-day message shows. On day 116, 115
        ' < 116 and the trial is expired.
        If currentYear = firstYear Then
            If firstDay + 15 < currentDay Then
                expired = True
                infoMessage = "This trial period has expired! The background change feature has been disabled! You must purchase and activate this software to continue using the background change feature."
                CheckBox1.Checked = False
                ' Expiry unchecks CheckBox1 and sets the class's locked flag.
                locked = True
            Else
                Dim dayCountdown As Integer = 15 - (currentDay - firstDay)
                infoMessage = "You have " & dayCountdown & " days left on this trial period."
                If dayCountdown = 0 Then
                    infoMessage = "This is your last day left on this trial period."
                End If
            End If
        Else
            ' Any year other than the start year takes this branch. Example: starting on day 360,
            ' on day 5 of a later year, totalDays is 365 - 360 + 5 = 10, leaving 5 days.
            Dim totalDays As Integer = 365 - firstDay + currentDay
            If totalDays > 15 Then
                expired = True
                infoMessage = "This trial  period has expired! The background change feature has been disabled! You must purchase and activate this software to continue using the background change feature."
                CheckBox1.Checked = False
                locked = True
            Else
                Dim dayCountdown As Integer = 15 - totalDays
                infoMessage = "You have " & dayCountdown & " days left on this trial period."
                If dayCountdown = 0 Then
                    infoMessage = "This is your last day left on this trial period."
                End If
            End If
        End If
        Label4.Text = infoMessage
        Return expired
    End Function

    Private Sub EndGame()
        Label4.Text = "Activation has been unsuccessful. This program will exit! Open it back up to try again."
        MsgBox("Activation has been unsuccessful. This program will exit! Open it back up to try again.")
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Each of the four TextChanged handlers moves focus to the next box once its own box reaches
    ''' five characters. Button10 is enabled only while all four boxes have at least five
    ''' characters, which is what lets IsKeyGood safely take the first character of TextBox3.
    ''' </summary>
    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
        If TextBox3.Text.Length >= 5 Then TextBox4.Focus()
        If TextBox3.Text.Length >= 5 And TextBox4.Text.Length >= 5 And TextBox5.Text.Length >= 5 And TextBox6.Text.Length >= 5 Then
            Button10.Enabled = True
            Button10.Focus()
        Else
            Button10.Enabled = False
        End If
    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged
        If TextBox4.Text.Length >= 5 Then TextBox5.Focus()
        If TextBox3.Text.Length >= 5 And TextBox4.Text.Length >= 5 And TextBox5.Text.Length >= 5 And TextBox6.Text.Length >= 5 Then
            Button10.Enabled = True
            Button10.Focus()
        Else
            Button10.Enabled = False
        End If
    End Sub

    Private Sub TextBox5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged
        If TextBox5.Text.Length >= 5 Then TextBox6.Focus()
        If TextBox3.Text.Length >= 5 And TextBox4.Text.Length >= 5 And TextBox5.Text.Length >= 5 And TextBox6.Text.Length >= 5 Then
            Button10.Enabled = True
            Button10.Focus()
        Else
            Button10.Enabled = False
        End If
    End Sub

    Private Sub TextBox6_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox6.TextChanged
        ' The last box has no next box, so focus goes straight to the submit button.
        If TextBox6.Text.Length >= 5 Then Button10.Focus()
        If TextBox3.Text.Length >= 5 And TextBox4.Text.Length >= 5 And TextBox5.Text.Length >= 5 And TextBox6.Text.Length >= 5 Then
            Button10.Enabled = True
            Button10.Focus()
        Else
            Button10.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The validator gets the full upper-cased code and the upper-cased first segment. A first
    ''' character outside A-Z and 0-9 matches no case, so isKeyValid stays False and the key is
    ''' rejected.
    ''' </summary>
    Private Function IsKeyGood() As Boolean
        Dim isKeyValid As Object = False
        Dim sn2 As String
        Dim strKEYIN As String = Me.TextBox3.Text & Me.TextBox4.Text & Me.TextBox5.Text & Me.TextBox6.Text
        strKEYIN = strKEYIN.ToUpper
        ' The first character of the first segment decides which checker runs. Because it is
        ' upper-cased, typing "a" or "A" gives the same result.
        Dim sn1 As String = Me.TextBox3.Text.Substring(0, 1).ToUpper
        sn2 = Me.TextBox3.Text.ToUpper
        Select Case sn1
            Case "A"
                isKeyValid = IsAGood(strKEYIN, sn2)
            Case "B"
                isKeyValid = IsBGood(strKEYIN, sn2)
            Case "C"
                isKeyValid = IsCGood(strKEYIN, sn2)
            Case "D"
                isKeyValid = IsDGood(strKEYIN, sn2)
            Case "E"
                isKeyValid = IsEGood(strKEYIN, sn2)
            Case "F"
                isKeyValid = IsFGood(strKEYIN, sn2)
            Case "G"
                isKeyValid = IsGGood(strKEYIN, sn2)
            Case "H"
                isKeyValid = IsHGood(strKEYIN, sn2)
            Case "I"
                isKeyValid = IsIGood(strKEYIN, sn2)
            Case "J"
                isKeyValid = IsJGood(strKEYIN, sn2)
            Case "K"
                isKeyValid = IsKGood(strKEYIN, sn2)
            Case "L"
                isKeyValid = IsLGood(strKEYIN, sn2)
            Case "M"
                isKeyValid = IsMGood(strKEYIN, sn2)
            Case "N"
                isKeyValid = IsNGood(strKEYIN, sn2)
            Case "O"
                isKeyValid = IsOGood(strKEYIN, sn2)
            Case "P"
                isKeyValid = IsPGood(strKEYIN, sn2)
            Case "Q"
                isKeyValid = IsQGood(strKEYIN, sn2)
            Case "R"
                isKeyValid = IsRGood(strKEYIN, sn2)
            Case "S"
                isKeyValid = IsSGood(strKEYIN, sn2)
            Case "T"
                isKeyValid = IsTGood(strKEYIN, sn2)
            Case "U"
                isKeyValid = IsUGood(strKEYIN, sn2)
            Case "V"
                isKeyValid = IsVGood(strKEYIN, sn2)
            Case "W"
                isKeyValid = IsWGood(strKEYIN, sn2)
            Case "X"
                isKeyValid = IsXGood(strKEYIN, sn2)
            Case "Y"
                isKeyValid = IsYGood(strKEYIN, sn2)
            Case "Z"
                isKeyValid = IsZGood(strKEYIN, sn2)
            Case "1"
                isKeyValid = Is1Good(strKEYIN, sn2)
            Case "2"
                isKeyValid = Is2Good(strKEYIN, sn2)
            Case "3"
                isKeyValid = Is3Good(strKEYIN, sn2)
            Case "4"
                isKeyValid = Is4Good(strKEYIN, sn2)
            Case "5"
                isKeyValid = Is5Good(strKEYIN, sn2)
            Case "6"
                isKeyValid = Is6Good(strKEYIN, sn2)
            Case "7"
                isKeyValid = Is7Good(strKEYIN, sn2)
            Case "8"
                isKeyValid = Is8Good(strKEYIN, sn2)
            Case "9"
                isKeyValid = Is9Good(strKEYIN, sn2)
            Case "0"
                isKeyValid = Is0Good(strKEYIN, sn2)
        End Select
        ' isKeyValid is declared as Object and converted to Boolean on return, so each checker's
        ' result must be convertible to Boolean.
        Return isKeyValid
    End Function

End Class
