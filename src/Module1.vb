Imports System.Runtime.InteropServices
Module Module1

#Region "These are constants used by the Win32 API"
    Public Const SWP_NOACTIVATE As Int32 = &H10
    Public Const SWP_NOZORDER As Int32 = &H4
    Public Const SWP_SHOWWINDOW As Int32 = &H40
    Public Const GWL_STYLE As Int32 = -16
    Public Const WS_CHILD As Int32 = &H40000000
    Public Const GWL_HWNDPARENT As Int32 = -8
    ''' <summary>
    ''' SetWindowPos ignores this value when SWP_NOZORDER is passed, as SetForm does.
    ''' </summary>
    Public Const HWND_TOP As Int32 = 0
#End Region

#Region "Rect structure - Win API"
    Public Structure RECT
        Public left As Int32
        Public top As Int32
        Public right As Int32
        Public bottom As Int32
    End Structure
#End Region

#Region "These are functions used in the Win API"
    Declare Function GetClientRect Lib "user32" _
        (ByVal hwnd As Int32,
        ByRef lpRect As RECT) As Int32
    Declare Function GetWindowLong Lib "user32" _
        Alias "GetWindowLongA" (ByVal hwnd As Int32,
        ByVal nIndex As Int32) As Int32
    Declare Function SetWindowLong Lib "user32" _
        Alias "SetWindowLongA" (ByVal hwnd As Int32,
        ByVal nIndex As Int32, ByVal dwNewInteger As Int32) As Int32
    Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Int32,
        ByVal hWndInsertAfter As Int32, ByVal x As Int32,
        ByVal y As Int32, ByVal cx As Int32, ByVal cy As Int32,
        ByVal wFlags As Int32) As Int32
    Declare Function SetParent Lib "user32" (ByVal hWndChild As Int32,
        ByVal hWndNewParent As Int32) As Int32
#End Region

    'Variable Declarations
    Public m_Action As ActionType

    Public Enum ActionType As Integer
        actConfigure = 0
        actPreview = 1
        actRun = 2
    End Enum

    ''' <summary>
    ''' Windows Forms needs the single-threaded apartment on the UI thread.
    ''' </summary>
    <STAThread()> _
    Public Sub Main(ByVal args() As String)
        'creating a variable if obj
        Dim obj As Form
        ' With no arguments, as when the file is opened directly, the saver runs.
        Select Case args.Length
            Case 0
                'The user has not passed any arguments, so simply 
                'Run the screensaver.
                m_Action = ActionType.actRun
            Case Else
                'Here we do a select case with all the values which can 
                'be passed into the screensaver. Remember, they maybe 
                'uppercase or lowercase or a combination of these.
                Select Case args(0).ToLower.Substring(0, 2)
                    Case "/p"
                        m_Action = ActionType.actPreview
                    Case "/c"
                        m_Action = ActionType.actConfigure
                    Case "/s"
                        m_Action = ActionType.actRun
                    ' Unknown switches fall back to running the saver.
                    Case Else
                        m_Action = ActionType.actRun
                End Select
        End Select

        Select Case m_Action
            Case ActionType.actRun
                'The user wants to run the screensaver
                obj = New Form1
                Application.Run(obj)
            Case ActionType.actConfigure
                'The user wants to configure the screensaver
                obj = New Form2
                Application.Run(obj)
            Case ActionType.actPreview
                'The user wants to run the screensaver preview
                obj = New Form1
                ' Preview needs the preview window handle as the second argument, as in "/p 1234",
                ' and without it args(1) throws.
                SetForm(obj, args(1))
                Application.Run(obj)
        End Select
    End Sub

    ''' <summary>
    ''' Embeds the form in the preview window, whose handle arrives as decimal text, and sizes it to
    ''' fill that window's client area.
    ''' </summary>
    Private Sub SetForm(ByRef frm As Form, ByRef arg As String)
        'This procedures sets the screensaver form to
        'show a preview screensaver in the screensaver
        'dialog. I urge you to lookup each one of these 
        'functions. Use the MSDN to lookup more information.

        Dim myID As Int32 = Int32.Parse(arg)
        Dim r As New RECT
        Dim myStyle As Int32
        Dim newStyle As Int32
        'Get a client rect
        GetClientRect(myID, r)
        'And set the properties
        With frm
            .WindowState = FormWindowState.Normal
            .FormBorderStyle = FormBorderStyle.None
            ' A client rectangle always starts at 0,0, so right and bottom are the width and
            ' height.
            .Width = r.right
            .Height = r.bottom
        End With

        'Change the parent window
        myStyle = GetWindowLong(frm.Handle.ToInt32(), GWL_STYLE)
        ' WS_CHILD is set before SetParent so the form acts as a child clipped to the preview
        ' window rather than as a top-level window.
        newStyle = (myStyle Or WS_CHILD)
        SetWindowLong(frm.Handle.ToInt32(), GWL_STYLE, newStyle)

        SetParent(frm.Handle.ToInt32(), myID)

        ' This also makes the preview window the form's owner.
        SetWindowLong(frm.Handle.ToInt32(), GWL_HWNDPARENT, myID)

        'Change the parent window position
        SetWindowPos(frm.Handle.ToInt32(), HWND_TOP, r.left, 0, r.right, r.bottom, SWP_NOZORDER Or SWP_NOACTIVATE Or SWP_SHOWWINDOW)

    End Sub

End Module
