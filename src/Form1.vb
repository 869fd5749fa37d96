Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.IO

Public Class Form1

    'Declare components
    Private path As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\ixveren\MITENIX Random Screen Saver Starter"
    Private picturesPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
    Private randomObject As New Random()
    Declare Auto Function SystemParametersInfo Lib "user32.dll" Alias "SystemParametersInfo" (ByVal uAction As Integer, ByVal uParam As Integer, ByVal lpvParam As String, ByVal fuWinIni As Integer) As Integer
    Private Const SPI_SETDESKWALLPAPER = 20
    Private Const SPIF_UPDATEINIFILE = &H1
    Private Const SPIF_SENDWININICHANGE = &H2


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Application.EnableVisualStyles()
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Returns a value from 0 to i - 1, because the upper bound of Random.Next is exclusive.
    ''' </summary>
    Private Function GetScrNumber(ByVal i As Integer)
        GetScrNumber = randomObject.Next(0, i)
    End Function
    ''' <summary>
    ''' Picks a random .scr file from the pictures folder, leaving out this program's own file.
    ''' </summary>
    Private Function GetRamdomScrName()
        ' Make an object of type DirectoryInfo using path 
        Dim dir As New DirectoryInfo(picturesPath)
        ' Collect list of FileInfo structures of objects in the DirectoryInfo  
        Dim filesname() As FileInfo = dir.GetFiles()
        Dim scrName As String = "CaldeRa.scr".ToLower
        Dim c As Integer
        ' Label1 holds the comma-joined names while the list is built, so its caption is lost and
        ' callers set it again afterwards.
        Label1.Text = ""
        For Each f As FileInfo In filesname
            ' The extension test is case-sensitive, so only lowercase ".scr" files are listed.
            If f.Extension = ".scr" And Not f.Name.ToLower.Equals(scrName) Then
                Label1.Text &= f.Name & ","
            End If
        Next
        Dim ScrNames() As String = Regex.Split(Label1.Text, ",")
        ' The list ends with a comma, so the last split part is empty, and Length - 1 as the
        ' exclusive bound leaves it out. "a.scr,b.scr," gives three parts and an index of 0 or 1.
        ' With no match the only part is empty, and the result is the folder path with a trailing
        ' backslash.
        c = randomObject.Next(0, ScrNames.Length - 1)
        GetRamdomScrName = picturesPath & "\" & ScrNames(c)
    End Function
    Private Function GetColor()
        ' Each channel lies in 0 to 254 because the upper bound is exclusive.
        Dim red As Integer = randomObject.Next(0, 255)
        Dim green As Integer = randomObject.Next(0, 255)
        Dim blue As Integer = randomObject.Next(0, 255)
        GetColor = Color.FromArgb(red, green, blue)
        red = Nothing
        green = Nothing
        blue = Nothing
    End Function

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Set label
        Me.Label1.Text = "ixveren" & vbNewLine & "Random" & vbNewLine & "Screen Saver" & vbNewLine & "Starter"
        'Checking for various modes
        If m_Action = ActionType.actRun Then
            'Hide before ss starts
            Me.Hide()

            'Get ss path info
            Dim ScrName As String
            Try
                ' The config file holds comma-terminated saver names without the ".scr" extension,
                ' looked up in the pictures folder.
                Dim sFile As String = path & "\configfile"
                Dim ScrNames() As String
                'Creating a new StreamReader object
                Dim sr As New StreamReader(sFile)
                'Reading contents of the file
                ScrNames = Regex.Split(sr.ReadToEnd(), ",")
                'Closing StreamReader, if it is not closed then 
                'config file is locked for other programs 
                'such as all regular programs like notepad
                sr.Close()
                If ScrNames.Length - 1 >= 1 Then
                    ' The same trailing-comma rule applies here: "a,b," has three parts and yields
                    ' index 0 or 1.
                    Dim randomScrNumber As Integer = GetScrNumber(ScrNames.Length - 1)
                    If Not System.IO.File.Exists(picturesPath & "\" & ScrNames(randomScrNumber) & ".scr") Then
                        ScrName = GetRamdomScrName()
                    Else
                        ScrName = picturesPath & "\" & ScrNames(randomScrNumber) & ".scr"
                    End If
                    sFile = Nothing
                    ScrNames = Nothing
                    randomScrNumber = Nothing
                Else
                    ScrName = GetRamdomScrName()
                    Me.Label1.Text = "ixveren" & vbNewLine & "Random" & vbNewLine & "Screen Saver" & vbNewLine & "Starter"
                End If
            Catch ex As Exception
                ' Any failure reading the config file, including its absence, falls back to
                ' scanning the pictures folder.
                ScrName = GetRamdomScrName()
                Me.Label1.Text = "ixveren" & vbNewLine & "Random" & vbNewLine & "Screen Saver" & vbNewLine & "Starter"
            End Try
            Try
                ' object will start

                Process1.StartInfo.FileName = ScrName
                Process1.StartInfo.Arguments = ""
                Process1.StartInfo.UseShellExecute = True
                Process1.StartInfo.CreateNoWindow = False
                Process1.Start()
                ' This blocks until the started saver ends, so the wallpaper step only runs after
                ' that.
                Process1.WaitForExit()
                Process1.Close()

                ' The path match is exact and case-sensitive, and only this saver skips the
                ' wallpaper change.
                If Not (ScrName.Equals(picturesPath & "\WalletPhotoScreenSaver.scr")) Then
                    Call ChangeToRandomWallPaper()
                End If
                Application.Exit()

            Catch ex As Exception

                Application.Exit()

            End Try
            GC.Collect() 'hopefully free up some of that memory
        Else
            ' on preview mode ,for preview
            Me.BackColor = GetColor()
            Me.Label1.ForeColor = GetColor()
            Me.Label1.Text = "ixveren" & vbNewLine & "Random" & vbNewLine & "Screen Saver" & vbNewLine & "Starter"
            Me.Label1.Visible = True
        End If
        GC.Collect() 'hopefully free up some of that memory
    End Sub

    Private Sub ChangeToRandomWallPaper()
        If System.IO.File.Exists(path & "\wallpaper") Then

            Try
                Dim sFile As String = path & "\wallpaper"
                Dim ImgNames() As String
                'Creating a new StreamReader object
                Dim sr As New StreamReader(sFile)
                'Reading contents of the file
                ImgNames = Regex.Split(sr.ReadToEnd(), ",")
                'Closing StreamReader, if it is not closed then 
                'config file is locked for other programs 
                'such as all regular programs like notepad
                sr.Close()
                ' Index 0 holds the on/off flag and the settings dialog writes no comma after the
                ' last picture, so the pick spans 1 to Length - 1. "1,a.jpg,b.jpg" yields 1 or 2. A
                ' flag alone leaves index 1 out of range, and the empty Catch ignores it.
                Dim randomImageNumber As Integer = randomObject.Next(1, ImgNames.Length)
                ' The wallpaper changes only when the flag field is exactly "1".
                If (ImgNames(0).Equals("1")) Then
                    ChangeWallPaper(ImgNames(randomImageNumber))
                End If
                sFile = Nothing
                sr = Nothing
                ImgNames = Nothing
            Catch ex As Exception
            End Try
        End If
    End Sub
    Private Sub ChangeWallPaper(ByVal f As String)
        Me.Hide()
        Cursor.Show()
        Dim newFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\ixveren\WalletphotoScreenSaver"
        Try
            ' The picture is saved as BMP to one fixed file, which is overwritten on each change.
            Dim sFile As String = newFolder & "\wp.bmp"
            Dim img As System.Drawing.Image
            img = System.Drawing.Image.FromFile(f)
            Try
                img.Save(sFile, System.Drawing.Imaging.ImageFormat.Bmp)
            Finally
                img.Dispose()
            End Try
            ' The setting persists and running programs are told of the change.
            SystemParametersInfo(SPI_SETDESKWALLPAPER, 0, sFile, SPIF_UPDATEINIFILE Or SPIF_SENDWININICHANGE)
            sFile = Nothing
            img = Nothing

        Catch ex As Exception

        End Try
    End Sub

End Class
