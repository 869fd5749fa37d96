Imports System.Runtime.InteropServices

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A home folder of the test's own, with its Pictures folder and the data folder that Form1 and
''' Form2 read. Mono takes ApplicationData from XDG_CONFIG_HOME and the Pictures folder from the
''' user-dirs.dirs there, so forms made in this process use it too; a started program gets HOME.
''' </summary>
Public Class TestHome
    Implements IDisposable

    Public Shared ReadOnly Exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CaldeRa.exe")
    Public ReadOnly Home, Pictures, Data As String

    Public Sub New()
        Home = Path.Combine(Path.GetTempPath(), "caldera-test-" & Guid.NewGuid().ToString("N"))
        Pictures = Path.Combine(Home, "Pictures")
        Data = Path.Combine(Home, ".config", "ixveren", "MITENIX Random Screen Saver Starter")
        Directory.CreateDirectory(Pictures)
        Directory.CreateDirectory(Data)
        File.WriteAllText(Path.Combine(Home, ".config", "user-dirs.dirs"), "XDG_PICTURES_DIR=""" & Pictures & """" & vbLf)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Home, ".config"))
    End Sub

    Public Sub WriteData(name As String, text As String)
        File.WriteAllText(Path.Combine(Data, name), text)
    End Sub

    Public Function ReadData(name As String) As String
        Return File.ReadAllText(Path.Combine(Data, name))
    End Function

    ''' <summary>
    ''' A saver of the test's own: a script that logs its name and switch when it starts and ends. Its
    ''' preview (/p) runs until it is killed; the rest take a second.
    ''' </summary>
    Public Function Saver(name As String) As String
        Dim file As String = Path.Combine(Pictures, name & ".scr")
        Dim log As String = " >> """ & Path.Combine(Home, "log") & """" & vbLf
        IO.File.WriteAllText(file, "#!/bin/sh" & vbLf & "echo """ & name & " $1""" & log &
            "case ""$1"" in /p) exec sleep 60;; *) sleep 1;; esac" & vbLf & "echo """ & name & " $1 ended""" & log)
        Process.Start("chmod", "+x """ & file & """").WaitForExit()
        Return file
    End Function

    ''' <summary>The savers started, each with its switch, one a line.</summary>
    Public Function SaverLog() As String()
        Dim file As String = Path.Combine(Home, "log")
        Return If(IO.File.Exists(file), IO.File.ReadAllLines(file), New String() {})
    End Function

    Public Function Picture(name As String, width As Integer, height As Integer) As String
        Dim file As String = Path.Combine(Pictures, name)
        Using b As New Bitmap(width, height)
            b.Save(file, Imaging.ImageFormat.Png)
        End Using
        Return file
    End Function

    ''' <summary>Starts the built program as a user would, with this home.</summary>
    Public Function Start(args As String) As Process
        Dim info As New ProcessStartInfo(Exe, args)
        info.UseShellExecute = False
        info.RedirectStandardError = True
        info.EnvironmentVariables("HOME") = Home
        Return Process.Start(info)
    End Function

    ''' <summary>Runs the program to its end and returns what it wrote on standard error.</summary>
    Public Function Run(args As String) As String
        Using p As Process = Start(args)
            Dim errors As String = p.StandardError.ReadToEnd()
            Assert.True(p.WaitForExit(60000), "CaldeRa " & args & " did not end")
            Return errors
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(Home, True)
        Catch
        End Try
    End Sub
End Class

''' <summary>Runs a form through Application.Run on a thread of its own, as Module1.Main does.</summary>
Public Class FormRun
    Implements IDisposable

    Public ReadOnly Form As Form
    Private ReadOnly thread As Thread

    Public Sub New(make As Func(Of Form))
        Dim made As Form = Nothing
        Dim shown As New ManualResetEvent(False)
        thread = New Thread(Sub()
                                made = make()
                                AddHandler made.Shown, Sub() shown.Set()
                                Application.Run(made)
                            End Sub)
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        Assert.True(shown.WaitOne(30000), "the form did not show")
        Form = made
    End Sub

    ''' <summary>Does a user's step on the form's thread and waits for it.</summary>
    Public Sub Act(a As Action)
        Form.Invoke(a)
    End Sub

    ''' <summary>Starts a step that may block the form's thread, as ShellandWait does, and returns.</summary>
    Public Sub Post(a As Action)
        Form.BeginInvoke(a)
    End Sub

    Public Function Read(Of T)(f As Func(Of T)) As T
        Return CType(Form.Invoke(f), T)
    End Function

    Public Sub WaitUntil(condition As Func(Of Boolean), what As String, Optional seconds As Integer = 30)
        Dim ends As Date = Date.Now.AddSeconds(seconds)
        Do Until Read(condition)
            Assert.True(Date.Now < ends, "timed out waiting until " & what)
            Thread.Sleep(100)
        Loop
    End Sub

    Public Function Ended(Optional seconds As Integer = 30) As Boolean
        Return thread.Join(seconds * 1000)
    End Function

    ''' <summary>Whether any pixel of the control on screen differs from colour.</summary>
    Public Function ShowsOtherThan(c As Control, colour As Color) As Boolean
        Dim area As Rectangle = Read(Function() c.RectangleToScreen(c.ClientRectangle))
        Using shot As New Bitmap(area.Width, area.Height)
            Using g As Graphics = Graphics.FromImage(shot)
                g.CopyFromScreen(area.Location, Point.Empty, area.Size)
            End Using
            For x As Integer = 0 To area.Width - 1 Step 4
                For y As Integer = 0 To area.Height - 1 Step 4
                    If shot.GetPixel(x, y).ToArgb() <> colour.ToArgb() Then Return True
                Next
            Next
        End Using
        Return False
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not thread.IsAlive Then Return
        Try
            Post(Sub() Application.Exit())
        Catch
        End Try
        thread.Join(30000)
    End Sub
End Class
