' Keeps another program running and placed on screen, exports its reports in numbered order, and
' gives the user a strip of line/deco buttons and a litho number box. Settings are read from the
' "LVS Export" section of App.ini at load, and choices are written back there as soon as they
' change. Timer1 is the main loop: each tick calls PositionWindow to start or place the external
' window, then DrawPrg to relabel and lay out this form, and after two warm-up ticks
' ExportReports, which advances the saved counter lfdnr. Typing in txtLitho pauses that loop, and
' the litho history lives in LithoSource, mirrored to ten ini keys and shown in lvLitho.
Imports System.Data.OleDb
Imports System.IO
Imports System.ComponentModel
Imports System.Text

Public Class frmMain

    ''' <summary>
    ''' The ini file sits next to the executable, and every GetIniStr and SetIniStr call reads or
    ''' writes through this one object.
    ''' </summary>
    Public AppIniFile As New IniFile(Application.StartupPath & "\App.ini")
    ''' <summary>
    ''' Set for the length of an ExportReports pass, so a tick handled during that pass does not
    ''' start a second pass over the same report numbers.
    ''' </summary>
    Private exprep As Boolean
    ''' <summary>
    ''' Countdown of Timer1 ticks before exports may start. Load sets it to 2, and each tick lowers
    ''' it until it reaches 0.
    ''' </summary>
    Private prgstart As Int32
    ''' <summary>
    ''' Distinct, sorted litho numbers, at most ten after btnLitho_Click. It is persisted as ini
    ''' keys PrgLithoNr0 to PrgLithoNr9, separate from the single key PrgLithoNr that holds the
    ''' current number.
    ''' </summary>
    Private ReadOnly LithoSource As New List(Of String)
    ''' <summary>
    ''' Win32 values for SetWindowPos: the insert-after handles and the bit flags. The flags are
    ''' combined with Or, as PositionWindow does.
    ''' </summary>
    Const HWND_BOTTOM As Long = 1
    Const HWND_NOTOPMOST As Long = -2
    Const HWND_TOP As Long = 0
    Const HWND_TOPMOST As Long = -1
    Const SWP_NOSIZE As Long = &H1
    Const SWP_NOMOVE As Long = &H2
    Const SWP_NOZORDER As Long = &H4
    Const SWP_NOREDRAW As Long = &H8
    Const SWP_NOACTIVATE As Long = &H10
    Const SWP_FRAMECHANGED As Long = &H20
    Const SWP_SHOWWINDOW As Long = &H40
    Const SWP_HIDEWINDOW As Long = &H80
    Const SWP_NOCOPYBITS As Long = &H100
    Const SWP_NOOWNERZORDER As Long = &H200
    Const SWP_NOSENDCHANGING As Long = &H400
    Const SWP_DEFERERASE As Long = &H2000
    Const SWP_ASYNCWINDOWPOS As Long = &H4000
    ''' <summary>
    ''' Win32 nCmdShow values for ShowWindow.
    ''' </summary>
    Const SW_HIDE = 0
    Const SW_MAXIMIZE = 3
    Const SW_MINIMIZE = 6
    Const SW_NORMAL = 1
    Const SW_SHOW = 5

    Const SW_RESTORE = 9
    Const SW_SHOWMAXIMIZED = 3
    Const SW_SHOWMINIMIZED = 2
    Const SW_SHOWMINNOACTIVE = 7
    Const SW_SHOWNA = 8
    Const SW_SHOWNOACTIVATE = 4
    Const SW_SHOWNORMAL = 1

    Public Const GWL_HWNDPARENT = (-8)
    ''' <summary>
    ''' Matches the EnumWindows callback. Returning True asks Windows to go on to the next top-level
    ''' window.
    ''' </summary>
    Public Delegate Function EnumWindowsProc(ByVal hwnd As IntPtr, ByVal lParam As Integer) As Boolean
    Public Declare Auto Function SetWindowPos Lib "user32.dll" (ByVal hWnd As System.IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As Integer) As Boolean
    Public Declare Auto Function SetActiveWindow Lib "user32.dll" (ByVal hwnd As IntPtr) As Int32
    Private Declare Auto Function SetForegroundWindow Lib "user32.dll" (ByVal hWnd As System.IntPtr) As Boolean
    Public Declare Function EnumWindows Lib "user32.dll" (ByVal lpEnumFunc As EnumWindowsProc, ByVal lParam As Int32) As Int32
    Public Declare Function IsWindowVisible Lib "user32.dll" (ByVal hwnd As IntPtr) As Boolean
    ''' <summary>
    ''' ANSI call that fills the passed string buffer with the title. The caller must size the
    ''' buffer, including room for the terminating null.
    ''' </summary>
    Public Declare Function GetWindowText Lib "user32.dll" Alias "GetWindowTextA" (ByVal hwnd As IntPtr, ByVal lpString As String, ByVal cch As Int32) As Int32
    Public Declare Function GetWindowTextLength Lib "user32.dll" Alias "GetWindowTextLengthA" (ByVal hwnd As IntPtr) As Int32
    Public Declare Function GetWindowLong Lib "user32.dll" Alias "GetWindowLongA" (ByVal hwnd As IntPtr, ByVal nIndex As Int32) As Int32
    Public Declare Function GetParent Lib "user32.dll" (ByVal hwnd As IntPtr) As IntPtr
    ''' <summary>
    ''' windowtitle and windowhwnd hold the external program's window, found by title prefix
    ''' I9500Win. mytitle and myhwnd hold the window whose title starts with "LVS E". Both pairs are
    ''' filled by EnumWinProc.
    ''' </summary>
    Private windowtitle As String
    Private windowhwnd As IntPtr
    Private mytitle As String
    Private myhwnd As IntPtr
    Private newwindowlist As List(Of String)
    Private newhwndlist As List(Of IntPtr)
    Declare Function ShowWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal nCmdShow As Integer) As Integer
    Declare Auto Function FindWindow Lib "user32" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    ''' <summary>
    ''' Brings the first process with this name to the front and sends it an Enter keystroke. If no
    ''' such process exists, nothing happens.
    ''' </summary>
    Public Sub FocusWindow(ByVal ProcessName As String)
        Dim targetProcess As Process = Process.GetProcessesByName(ProcessName).FirstOrDefault()
        If targetProcess IsNot Nothing Then
            SetForegroundWindow(targetProcess.MainWindowHandle)
            SendKeys.SendWait("~")
        End If
    End Sub

    ''' <summary>
    ''' Called once for each top-level window. The buffer is the title length plus one because the
    ''' API writes a terminating null, and that last character is cut off again before use. Windows
    ''' with an empty title are skipped. When several titles match a prefix, the last one enumerated
    ''' wins.
    ''' </summary>
    Private Function EnumWinProc(ByVal hwnd As IntPtr, ByVal lParam As Int32) As Boolean

        Dim Tmpstr As String = String.Empty.PadLeft(GetWindowTextLength(hwnd) + 1)
        GetWindowText(hwnd, Tmpstr, Tmpstr.Length)

        If Not String.IsNullOrEmpty(Tmpstr.Substring(0, Tmpstr.Length - 1)) Then
            Dim tmp As String
            tmp = Tmpstr.Substring(0, Tmpstr.Length - 1)
            If tmp.StartsWith(I9500Win) Then
                windowtitle = tmp
                windowhwnd = hwnd
            End If
            If tmp.StartsWith( "LVS E") Then
                mytitle = tmp
                myhwnd = hwnd
            End If
            newwindowlist.Add(tmp)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Starts a new title list, then lets EnumWindows fill it and the matched handles through
    ''' EnumWinProc.
    ''' </summary>
    Private Sub RefreshWindowList()
        newwindowlist = New List(Of String)()
        EnumWindows(AddressOf EnumWinProc, -1)
    End Sub

    ''' <summary>
    ''' Runs on every tick. If the process named I9500Name is running, this window is restored and
    ''' brought forward first. Then the external window, if its title was found, is shown, moved to
    ''' I9500X/I9500Y with size I9500W x I9500H, kept out of the topmost band, and raised. If the
    ''' process is not running, I9500Exe is launched, and the next tick will find and place it.
    ''' </summary>
    Private Sub PositionWindow()
        Dim p() As Process

        p = Process.GetProcessesByName(I9500Name)
        ' Cleared before enumeration so that a window closed since the last tick is not placed
        ' through a stale handle.
        windowhwnd = Nothing
        windowtitle = ""

        If p.GetUpperBound(0) >=0 Then
            RefreshWindowList()

            If mytitle.Length >= 0 Then
                ShowWindow(myhwnd,SW_RESTORE)
                SetActiveWindow(myhwnd)
                SetForegroundWindow(myhwnd)
            End If

            If windowtitle.Length > 0 Then
                'https://docs.microsoft.com/de-de/windows/win32/api/winuser/nf-winuser-setwindowpos
                ShowWindow(windowhwnd, SW_NORMAL)
                ' SWP_NOACTIVATE moves the window without activating it. Activation happens only
                ' through the explicit SetForegroundWindow on the next line.
                SetWindowPos(windowhwnd ,HWND_NOTOPMOST,I9500X,I9500Y,I9500W,I9500H,SWP_SHOWWINDOW Or SWP_NOACTIVATE)
                SetForegroundWindow(windowhwnd)
            End If
        Else
            Process.Start(I9500Exe)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the database file exists and is smaller than dbsize megabytes,
    ''' counted as 1,000,000 bytes each. With the default DbSize of 100, the limit is 100,000,000
    ''' bytes, so a 100,000,000-byte file already fails. A missing file and an access error also
    ''' return False; an access error is additionally shown and logged.
    ''' </summary>
    Public Function CheckDB() As Boolean
        On Error GoTo AppError
        Dim dbfile As New System.IO.FileInfo(I9500Mdb)
        If dbfile.Exists = True Then
            If dbfile.Length < (dbsize * 1000000) Then
                Return True     
            Else    
                Return False
            End If
        Else
            Return False
        End If

        Exit Function
AppError:
        MsgBox("Datenbank Zugriffsfehler: " & vbCrLf & I9500Mdb & vbCrLf & Err.Number & " (" & Err.Description & ")")
        logadd("Datenbank Zugriffsfehler: " & vbCrLf & I9500Mdb & vbCrLf & Err.Number & " (" & Err.Description & ")", 1)
        Return False    
    End Function
    ''' <summary>
    ''' Paints every line/deco button white and the one matching AktLinie green. It then saves
    ''' AktLinie, so the choice survives a restart. A value outside "1" to "8" leaves all buttons
    ''' white.
    ''' </summary>
    Private Sub ColorBtn()
        btnLiDe1.BackColor = Color.White
        btnLiDe2.BackColor = Color.White
        btnLiDe3.BackColor = Color.White
        btnLiDe4.BackColor = Color.White
        btnLiDe5.BackColor = Color.White
        btnLiDe6.BackColor = Color.White
        btnLiDe7.BackColor = Color.White
        btnLiDe8.BackColor = Color.White

        Select Case AktLinie
            Case "1"
                btnLiDe1.BackColor = Color.Green
            Case "2"
                btnLiDe2.BackColor = Color.Green
            Case "3"
                btnLiDe3.BackColor = Color.Green
            Case "4"
                btnLiDe4.BackColor = Color.Green
            Case "5"
                btnLiDe5.BackColor = Color.Green
            Case "6"
                btnLiDe6.BackColor = Color.Green
            Case "7"
                btnLiDe7.BackColor = Color.Green
            Case "8"
                btnLiDe8.BackColor = Color.Green
        End Select

        SetIniStr("AktLinie", AktLinie)
    End Sub

    ''' <summary>
    ''' Reads a key from section "LVS Export", falling back to IniDefault. If the read fails,
    ''' ErrorKrit is called, and if it returns, the function result is Nothing.
    ''' </summary>
    Private Function GetIniStr(ByVal IniKey As String, ByVal IniDefault As String) As String
        On Error GoTo AppError
        GetIniStr = AppIniFile.GetString("LVS Export", IniKey, IniDefault)
        Exit Function

AppError:
        ErrorKrit("Error: kann Einstellungen nicht lesen." & vbCrLf & "Bitte Programmpfade und Einstellungen überprüfen." & vbCrLf & Err.Number & " (" & Err.Description & ")" & vbCrLf & vbCrLf & "Programm wird beendet.", "INI Datei nicht lesbar")
        Exit Function
    End Function

    Private Sub SetIniStr(ByVal IniKey As String, ByVal IniValue As String)
        On Error GoTo AppError
        AppIniFile.WriteString("LVS Export", IniKey, IniValue)
        Exit Sub

AppError:
        ErrorKrit("Error: kann Einstellungen nicht lesen." & vbCrLf & "Bitte Programmpfade und Einstellungen überprüfen." & vbCrLf & Err.Number & " (" & Err.Description & ")" & vbCrLf & vbCrLf & "Programm wird beendet.", "INI Datei nicht lesbar")
        Exit Sub
    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Tmpstr As String
        Dim v as integer
        Icon = My.Resources.Edit_Yes

        ' Settings are read into shared variables that the rest of the form and the export code
        ' use. Only some of them are echoed straight into labels here.
        logdatei = GetIniStr("LogDatei", "app.log")

        loglvl = GetIniStr("LogLevel", "1")
        exportpfad = GetIniStr("ExportPfad", "C:\")
        lfdnr = GetIniStr("lfdnr", "1")
        AktLinie = GetIniStr("AktLinie", "1")

        ' A missing log file, and its folder when the path has one, is created up front. A failure
        ' is only shown, and loading continues.
        If File.Exists(logdatei) = False Then
            Try
                If Path.GetDirectoryName(logdatei) <> "" AndAlso Not Directory.Exists(Path.GetDirectoryName(logdatei)) Then
                    Directory.CreateDirectory(Path.GetDirectoryName(logdatei))
                End If
                File.Create(logdatei).Dispose()
            Catch ex As Exception
                MsgBox(ex.Message & Environment.NewLine)
            End Try
        End If

        ' The export folder is created in the same way. An error here is reported but does not
        ' stop startup.
        If (Not System.IO.Directory.Exists(exportpfad)) Then
            Try
                System.IO.Directory.CreateDirectory(exportpfad)
            Catch ex As Exception
                MsgBox(ex.Message & Environment.NewLine)
            End Try
        End If

        expfilesep = GetIniStr("Separator", ",")
        expdecimal = GetIniStr("Dezimal", ".")
        expfileheader = GetIniStr("UseHeader", "0")
        dbsize = GetIniStr("DbSize", "100")

        I9500Exe = GetIniStr("I9500Exe", "C:\Lanroro\I9500\I9500.exe")
        I9500Mdb = GetIniStr("I9500Mdb", "C:\Lanroro\I9500\I9500.mdb")
        I9500Name = GetIniStr("I9500Name", "9500I")
        I9500Win = GetIniStr("I9500Win", "DBLTEGRA")


        I9500X = GetIniStr("I9500X", "0")
        I9500Y = GetIniStr("I9500Y", "0")
        I9500W = GetIniStr("I9500W", "0")
        I9500H = GetIniStr("I9500H", "0")

        PrgPos = GetIniStr("PrgPos", "")

        PrgLiDe1 = GetIniStr("PrgLineDeco1", "")
        PrgLiDe2 = GetIniStr("PrgLineDeco2", "")
        PrgLiDe3 = GetIniStr("PrgLineDeco3", "")
        PrgLiDe4 = GetIniStr("PrgLineDeco4", "")
        PrgLiDe5 = GetIniStr("PrgLineDeco5", "")
        PrgLiDe6 = GetIniStr("PrgLineDeco6", "")
        PrgLiDe7 = GetIniStr("PrgLineDeco7", "")
        PrgLiDe8 = GetIniStr("PrgLineDeco8", "")

        CSVLine1 = GetIniStr("CSVLine1", "")
        CSVDeco1 = GetIniStr("CSVDeco1", "")
        CSVLine2 = GetIniStr("CSVLine2", "")
        CSVDeco2 = GetIniStr("CSVDeco2", "")
        CSVLine3 = GetIniStr("CSVLine3", "")
        CSVDeco3 = GetIniStr("CSVDeco3", "")
        CSVLine4 = GetIniStr("CSVLine4", "")
        CSVDeco4 = GetIniStr("CSVDeco4", "")
        CSVLine5 = GetIniStr("CSVLine5", "")
        CSVDeco5 = GetIniStr("CSVDeco5", "")
        CSVLine6 = GetIniStr("CSVLine6", "")
        CSVDeco6 = GetIniStr("CSVDeco6", "")
        CSVLine7 = GetIniStr("CSVLine7", "")
        CSVDeco7 = GetIniStr("CSVDeco7", "")
        CSVLine8 = GetIniStr("CSVLine8", "")
        CSVDeco8 = GetIniStr("CSVDeco8", "")

        PrgLitho = GetIniStr("PrgLitho", "")
        PrgLithoNr = GetIniStr("PrgLithoNr", "")

        PrgLine = GetIniStr("PrgLine", "")
        lblLinie.Text = PrgLine

        PrgDeco = GetIniStr("PrgDeco", "")
        lblDeco.Text = PrgDeco

        PrgStat1_1 = GetIniStr("PrgStat1_1", "")
        lblStatus1.Text = PrgStat1_1

        PrgStat1_2 = GetIniStr("PrgStat1_2", "")

        PrgStat2_1 = GetIniStr("PrgStat2_1", "")
        lblStatus2.Text = PrgStat2_1


        ' Enabling the timer here is safe before the remaining settings are read. Tick events
        ' arrive through the message loop, so they cannot run before Load returns.
        Timerstart()


        PrgX = GetIniStr("PrgX", "0")
        PrgY = GetIniStr("PrgY", "0")
        PrgW = GetIniStr("PrgW", "0")
        PrgH = GetIniStr("PrgH", "0")

        MDBConnString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & I9500Mdb & ";"

        Dim LithoSourceList As New List(Of String)

        ' Rebuilds the history from keys PrgLithoNr0 to PrgLithoNr9. Values are trimmed, blanks
        ' are dropped, and duplicates are removed, then the list is sorted as strings. Example:
        ' "12", " 12", "", "7" becomes "12", "7".
        For v = 0 To 9 Step 1
            Tmpstr = GetIniStr("PrgLithoNr" & v.ToString, "")
            If Tmpstr.Trim.Length > 0 Then
                LithoSource.Add(Tmpstr.Trim)
            End If
        Next
        LithoSourceList.AddRange(LithoSource.Distinct())
        LithoSource.Clear()
        LithoSource.AddRange(LithoSourceList)

        LithoSource.Sort()

        exprep = False
        ' Combined with the Shown handler's direct tick, this makes the third tick the first one
        ' that exports.
        prgstart = 2
        ColorBtn()
        ' Runs the database size check once right away, instead of waiting for the first DbTimer
        ' interval.
        DbTimer_Tick(Me, EventArgs.Empty)

        CultureDecimal = System.Globalization.CultureInfo.InstalledUICulture.NumberFormat.CurrencyDecimalSeparator
        CultureGroup = System.Globalization.CultureInfo.InstalledUICulture.NumberFormat.CurrencyGroupSeparator
    End Sub

    ''' <summary>
    ''' Runs on every tick. It relabels the eight buttons from the settings and hides any button
    ''' with an empty label; nothing here makes a hidden button visible again. It then docks the
    ''' form by PrgPos. Any value other than links, rechts, oben or unten leaves the position and
    ''' layout unchanged.
    ''' </summary>
    Private Sub DrawPrg()


        Dim screenwidth As Integer
        Dim screenheight As Integer


        screenwidth = Screen.PrimaryScreen.WorkingArea.Width
        screenheight = Screen.PrimaryScreen.WorkingArea.Height

        PanelStatus.Width = lblLitho.Width

        btnLiDe1.Text = PrgLiDe1
        btnLiDe2.Text = PrgLiDe2
        btnLiDe3.Text = PrgLiDe3
        btnLiDe4.Text = PrgLiDe4

        If PrgLiDe1 = "" Then
            btnLiDe1.Visible = False
        End If
        If PrgLiDe2 = "" Then
            btnLiDe2.Visible = False
        End If
        If PrgLiDe3 = "" Then
            btnLiDe3.Visible = False
        End If
        If PrgLiDe4 = "" Then
            btnLiDe4.Visible = False
        End If

        btnLiDe5.Text = PrgLiDe5
        btnLiDe6.Text = PrgLiDe6
        btnLiDe7.Text = PrgLiDe7
        btnLiDe8.Text = PrgLiDe8

        If PrgLiDe5 = "" Then
            btnLiDe5.Visible = False
        End If
        If PrgLiDe6 = "" Then
            btnLiDe6.Visible = False
        End If
        If PrgLiDe7 = "" Then
            btnLiDe7.Visible = False
        End If
        If PrgLiDe8 = "" Then
            btnLiDe8.Visible = False
        End If

        lblLitho.Text = PrgLitho
        ' Restoring txtLitho from PrgLithoNr on every tick is why editing must pause Timer1, as
        ' txtLitho_Enter does. Otherwise typed text would be overwritten.
        txtLitho.Text = PrgLithoNr

        Select Case LCase(PrgPos)
            Case "links"
                frmHori()
                Me.Location = New Point(0, 0)
            Case "rechts"
                frmHori()
                ' frmHori makes the form 2*100 + 3*12 + 20 = 256 pixels wide, so here it sits at x
                ' = screen width - 256.
                Me.Location = New Point(screenwidth - Me.Width, 0)
            Case "oben"
                frmVert()
                Me.Location = New Point(0, 0)
            Case "unten"
                frmVert()
                Me.Location = New Point(0, screenheight - Me.Height)
        End Select

    End Sub

    ''' <summary>
    ''' Builds a tall, narrow layout at the full working-area height. It has two button columns, at
    ''' x = 12 and x = 124, with rows stepping by 52 pixels: 64, 116, 168 and 220. The litho
    ''' controls, history list and status panel are stacked below them.
    ''' </summary>
    Private Sub frmHori()
        Dim maintop As Integer
        Dim btnwidth As Integer
        Dim lineheight As Integer
        Dim monitorsize As Rectangle

        maintop = 12
        btnwidth = 100
        lineheight = 40

        lblLinie.Top = maintop
        lblLinie.Left = maintop
        lblPlus.Top = maintop
        lblPlus.Left = lblLinie.Left + lblLinie.Width + maintop
        lblDeco.Top = maintop
        lblDeco.Left = lblPlus.Left + lblPlus.Width + maintop
        btnLiDe1.Top = (1 * lineheight) + (2 * maintop)
        btnLiDe1.Left = maintop
        btnLiDe2.Top = (1 * lineheight) + (2 * maintop)
        btnLiDe2.Left = btnwidth + 2 * maintop
        btnLiDe3.Top = (2 * lineheight) + (3 * maintop)
        btnLiDe3.Left = maintop
        btnLiDe4.Top = (2 * lineheight) + (3 * maintop)
        btnLiDe4.Left = btnwidth + 2 * maintop

        btnLiDe5.Top = (3 * lineheight) + (4 * maintop)
        btnLiDe5.Left = maintop
        btnLiDe6.Top = (3 * lineheight) + (4 * maintop)
        btnLiDe6.Left = btnwidth + 2 * maintop
        btnLiDe7.Top = (4 * lineheight) + (5 * maintop)
        btnLiDe7.Left = maintop
        btnLiDe8.Top = (4 * lineheight) + (5 * maintop)
        btnLiDe8.Left = btnwidth + 2 * maintop

        lblLitho.Top = (6 * lineheight) + (5 * maintop)
        lblLitho.Left = maintop
        txtLitho.Top = (7 * lineheight) + (6 * maintop)
        txtLitho.Left = maintop
        btnLitho.Top = txtLitho.Top
        btnLitho.Left = txtLitho.Left + txtLitho.Width
        lvLitho.Top = txtLitho.Top + lineheight
        lvLitho.Left = maintop
        lvLitho.Width = lblLitho.Width

        btnHist.Top = lvLitho.Top + lvLitho.Height
        btnHist.Left = maintop
        btnHist.Width = lblLitho.Width

        PanelStatus.Top = btnHist.Top + lineheight + maintop
        PanelStatus.Left = maintop

        monitorsize = Screen.PrimaryScreen.WorkingArea

        Me.Width = (2 * btnwidth) + (3 * maintop) + 20
        Me.Height = monitorsize.Height
    End Sub

    ''' <summary>
    ''' Builds a wide, short layout across the full working-area width. It is 2*40 + 3*12 + 30 = 146
    ''' pixels high. The buttons sit in two rows at x = 124, 236, 348 and 460, and the litho
    ''' controls start at x = 572.
    ''' </summary>
    Private Sub frmVert()
        Dim maintop As Integer
        Dim btnwidth As Integer
        Dim lineheight As Integer
        Dim monitorsize As Rectangle


        maintop = 12
        btnwidth = 100
        lineheight = 40

        lblLinie.Top = maintop
        lblLinie.Left = maintop
        lblPlus.Top = lblLinie.Top + lblLinie.Height
        lblPlus.Left = maintop
        lblDeco.Top = lblPlus.Top + lblPlus.Height
        lblDeco.Left = maintop
        btnLiDe1.Top = maintop
        btnLiDe1.Left = btnwidth + 2 * maintop
        btnLiDe2.Top = maintop
        btnLiDe2.Left = (2 * btnwidth) + (3 * maintop)
        btnLiDe3.Top = maintop
        btnLiDe3.Left = (3 * btnwidth) + (4 * maintop)
        btnLiDe4.Top = maintop
        btnLiDe4.Left = (4 * btnwidth) + (5 * maintop)

        btnLiDe5.Top = lineheight + (2 * maintop)
        btnLiDe5.Left = (1 * btnwidth) + (2 * maintop)
        btnLiDe6.Top = lineheight + (2 * maintop)
        btnLiDe6.Left = (2 * btnwidth) + (3 * maintop)
        btnLiDe7.Top = lineheight + (2 * maintop)
        btnLiDe7.Left = (3 * btnwidth) + (4 * maintop)
        btnLiDe8.Top = lineheight + (2 * maintop)
        btnLiDe8.Left = (4 * btnwidth) + (5 * maintop)

        lblLitho.Top = maintop
        lblLitho.Left = (5 * btnwidth) + (6 * maintop)

        txtLitho.Top = lineheight + (2 * maintop)
        txtLitho.Left = (5 * btnwidth) + (6 * maintop)
        btnLitho.Top = txtLitho.Top
        btnLitho.Left = txtLitho.Left + txtLitho.Width


        PanelStatus.Top = maintop
        PanelStatus.Left = txtLitho.Left + txtLitho.Width + maintop

        monitorsize = Screen.PrimaryScreen.WorkingArea

        Me.Width = monitorsize.Width
        Me.Height = (2 * lineheight) + (3 * maintop) + 30
    End Sub

    ''' <summary>
    ''' Exports each report after the last saved number, up to GetMaxRNr. lfdnr is saved after every
    ''' success, so a restart resumes at the right place. Example: lfdnr "41" and a maximum of 44
    ''' try 42, 43 and 44. If 43 fails, lfdnr stays "42", and the next pass retries 43. When the
    ''' maximum is not above lfdnr, the loop body never runs.
    ''' </summary>
    Private Sub ExportReports()
        exprep = True
        For n As Int32 = CInt(lfdnr) + 1 To GetMaxRNr Step 1
            If exportreport(n) Then
                lfdnr = n.ToString
                SetIniStr("lfdnr", lfdnr)
            Else
                ErrorNormal("Fehler beim Datenexport. Bitte kontrollieren Sie die Logdatei.", "Export Fehler")
                Exit For
            End If
        Next
        exprep = False
    End Sub

    ''' <summary>
    ''' The main loop. It also runs once directly from frmMain_Shown. The status label shows the
    ''' configured text followed by the current counter.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        PositionWindow()
        DrawPrg()
        If Not exprep And prgstart = 0 Then
            ExportReports()
        End If
        If prgstart > 0 Then
            prgstart -= 1
        End If
        lblStatus2.Text = PrgStat2_1 & lfdnr
    End Sub


    ''' <summary>
    ''' Writes the list to PrgLithoNr0 upward, then blanks the rest of the ten keys. A shorter list
    ''' therefore cannot leave old entries behind for Load to read back.
    ''' </summary>
    Private Sub UpdateLithoHistory()
        Dim v As Int32
        For v = 0 To LithoSource.Count - 1
            SetIniStr("PrgLithoNr" & v.ToString, LithoSource(v))
        Next

        If LithoSource.Count < 10 Then
            For v = LithoSource.Count To 9
                SetIniStr("PrgLithoNr" & v.ToString, "")
            Next
        End If
    End Sub

    Private Sub lblLitho_Click(sender As Object, e As EventArgs) Handles lblLitho.Click

    End Sub

    ''' <summary>
    ''' Pausing is shown to the user by a red status panel.
    ''' </summary>
    Private Sub TimerStop()
        Timer1.Enabled = False
        PanelStatus.BackColor = Color.Red
        lblStatus1.Text = PrgStat1_1
    End Sub

    Private Sub Timerstart()
        Timer1.Enabled = True
        PanelStatus.BackColor = Color.Green
        lblStatus1.Text = PrgStat1_2
    End Sub

    ''' <summary>
    ''' Pauses the tick loop while the number is edited, so DrawPrg and the window placement cannot
    ''' overwrite the box or take focus away.
    ''' </summary>
    Private Sub txtLitho_Enter(sender As Object, e As EventArgs) Handles txtLitho.Enter
        TimerStop()
        txtLitho.BackColor = SystemColors.Window
    End Sub


    ''' <summary>
    ''' Stores the accepted text as the current number. Validated runs only when txtLitho_Validating
    ''' did not cancel.
    ''' </summary>
    Private Sub txtLitho_Validated(sender As Object, e As EventArgs) Handles txtLitho.Validated
        PrgLithoNr = txtLitho.Text
        SetIniStr("PrgLithoNr", PrgLithoNr)
    End Sub

    ''' <summary>
    ''' Confirms the entry through btnLitho, then resumes the loop.
    ''' </summary>
    Private Sub txtLitho_Leave(sender As Object, e As EventArgs) Handles txtLitho.Leave
        btnLitho.Select()
        btnLitho.PerformClick()
        Timerstart()

    End Sub

    Private Sub txtLitho_KeyDown(sender As Object, e As KeyEventArgs) Handles txtLitho.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnLitho.Select()
            btnLitho.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Lets through letters a to z in either case, digits, and backspace (code 8), and swallows
    ''' every other key. For example, "-" (code 45) is dropped.
    ''' </summary>
    Private Sub txtLitho_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtLitho.KeyPress
        If (LCase(e.KeyChar) >= "a" And LCase(e.KeyChar) <= "z") Then

        Else
            Dim kc As Int32
            kc = Asc(e.KeyChar)
            If kc < 48 OrElse kc > 57 Then
                If kc <> 8 Then
                    e.Handled = True
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Cancelling keeps focus in the box until the text is 20 characters or fewer.
    ''' </summary>
    Private Sub txtLitho_Validating(sender As Object, e As CancelEventArgs) Handles txtLitho.Validating
        If txtLitho.Text.Length > 20 Then
            MsgBox("Bitte ein Zahl eingeben, maximal 20 Stellen.", vbSystemModal + vbCritical + vbOKOnly, "Fehlerhafte Eingabe")
            e.Cancel = True
        Else
            e.Cancel = False
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all eight buttons and maps the clicked button's name to AktLinie "1" to
    ''' "8". ColorBtn then recolours the buttons and saves the choice.
    ''' </summary>
    Private Sub btnLinieDeco_Click(sender As Object, e As EventArgs) Handles btnLiDe1.Click, btnLiDe2.Click, btnLiDe3.Click, btnLiDe4.Click, btnLiDe5.Click, btnLiDe6.Click, btnLiDe7.Click, btnLiDe8.Click
        Select Case DirectCast(sender, Button).Name
            Case "btnLiDe1"
                AktLinie = "1"
            Case "btnLiDe2"
                AktLinie = "2"
            Case "btnLiDe3"
                AktLinie = "3"
            Case "btnLiDe4"
                AktLinie = "4"
            Case "btnLiDe5"
                AktLinie = "5"
            Case "btnLiDe6"
                AktLinie = "6"
            Case "btnLiDe7"
                AktLinie = "7"
            Case "btnLiDe8"
                AktLinie = "8"
        End Select

        ColorBtn()
    End Sub

    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Cancelling the close event keeps the program, and so its timers, running. Anything other
        ' than Yes cancels.
        If MsgBox("Möchten Sie das Programm wirklich beenden?", vbSystemModal + vbCritical + vbYesNo + vbQuestion, "Programm beenden") = MsgBoxResult.Yes Then
            e.Cancel = False
        Else
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Only warns the user. Exports and window placement carry on regardless.
    ''' </summary>
    Private Sub DbTimer_Tick(sender As Object, e As EventArgs) Handles DbTimer.Tick
        If CheckDB() = False Then
            MsgBox("Datenbankgröße überschritten.", vbSystemModal + vbOKOnly + vbInformation, "Warnung")
        End If
    End Sub

    Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Timer1_Tick(Me, EventArgs.Empty)
    End Sub

    Private Sub txtLitho_Click(sender As Object, e As EventArgs) Handles txtLitho.Click
        LithoList()
    End Sub

    Private Sub btnLitho_Click(sender As Object, e As EventArgs) Handles btnLitho.Click
        ' A number already in the history, or an empty box, isn't added. The box still turns green
        ' to confirm it. A text that txtLitho_Validating refuses gets no further, as PerformClick
        ' does on .NET.
        If txtLitho.Text.Length > 20 Then Exit Sub
        If txtLitho.Text.Trim.Length > 0 AndAlso Not LithoSource.Contains(txtLitho.Text.Trim) Then
            If LithoSource.Count >= 10 Then
                ' Removes the element at index 9 repeatedly, (Count - 9) times, so only nine
                ' remain before the new entry is added. For example, a count of 10 removes one
                ' element and ends back at 10. Because the list is sorted, the dropped entries are
                ' the ones last in string order, not the oldest.
                For v As Int32 = 10 To LithoSource.Count
                    LithoSource.RemoveAt(9)
                Next
            End If
            LithoSource.Add(txtLitho.Text.Trim)
            LithoSource.Sort()
            UpdateLithoHistory()
            LithoList()
        End If
        ' The green box is the visible confirmation; txtLitho_Enter turns it back to the window
        ' colour.
        txtLitho.BackColor = Color.Green
    End Sub

    ''' <summary>
    ''' Empties the list, the history and all ten ini keys. The current PrgLithoNr is kept.
    ''' </summary>
    Private Sub btnHist_Click(sender As Object, e As EventArgs) Handles btnHist.Click
        lvLitho.Items.Clear()
        LithoSource.Clear()
        UpdateLithoHistory()
    End Sub

    ''' <summary>
    ''' Uses the column under the mouse. A click on the number column takes that number as current,
    ''' saves it, and confirms it through btnLitho. A click on the "X" column deletes the row and
    ''' rebuilds LithoSource in the list's remaining order before saving it.
    ''' </summary>
    Private Sub lvLitho_Click(sender As Object, e As EventArgs) Handles lvLitho.Click
        If lvLitho.SelectedItems.Count = 1 Then
            Dim clientPoint As Point = lvLitho.PointToClient(MousePosition)
            Dim hitTestInfo As ListViewHitTestInfo = lvLitho.HitTest(clientPoint)

            Dim nColumn As Integer = hitTestInfo.Item.SubItems.IndexOf(hitTestInfo.SubItem)

            If nColumn = 0 Then
                txtLitho.Text = lvLitho.SelectedItems(0).SubItems(0).Text()
                PrgLithoNr = txtLitho.Text
                SetIniStr("PrgLithoNr", PrgLithoNr)
                btnLitho.PerformClick()
            End If
            If nColumn = 1 Then
                hitTestInfo.Item.Remove()
                LithoSource.Clear()
                For v As Int32 = 1 To lvLitho.Items.Count
                    LithoSource.Add(lvLitho.Items(v - 1).Text)
                Next
                UpdateLithoHistory()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the columns and rows from LithoSource. Each row gets an "X" sub-item, which is the
    ''' delete target used by lvLitho_Click. BeginUpdate and EndUpdate avoid redrawing once per row.
    ''' </summary>
    Public Sub LithoList()
        Me.SuspendLayout()
        lvLitho.BeginUpdate()
        lvLitho.Items.Clear()
        lvLitho.Columns.Clear()
        lvLitho.Columns.Add("Lithonr.")
        lvLitho.Columns.Add("löschen")
        lvLitho.Columns(0).Width = 150
        lvLitho.Columns(1).Width = 36

        Dim lvi As ListViewItem
        For Each Obj As String In LithoSource
            lvi = New ListViewItem(Obj)
            lvi.SubItems.Add("X")
            lvLitho.Items.Add(lvi)
        Next
        lvLitho.EndUpdate()
        Me.ResumeLayout()
    End Sub

    Private Sub lvLitho_DrawItem(sender As Object, e As DrawListViewItemEventArgs) Handles lvLitho.DrawItem
    End Sub

    ''' <summary>
    ''' Draws each cell itself. The number column gets a green background when its row is selected.
    ''' The delete column is red with a white border, and its text is shifted 8 pixels right and 2
    ''' down. Drawing errors are ignored, and the Finally block releases the brushes, pen and format
    ''' in every case.
    ''' </summary>
    Private Sub lvLitho_DrawSubItem(sender As Object, e As DrawListViewSubItemEventArgs) Handles lvLitho.DrawSubItem
        Dim bkg As SolidBrush = New SolidBrush(Color.Green)
        Dim del As SolidBrush = New SolidBrush(Color.Red)
        Dim pen As New Pen(Color.White, 2)
        Dim r As Rectangle = e.Bounds
        Dim stringFormat As New StringFormat(StringFormatFlags.LineLimit)
        Try
            If e.ColumnIndex = 0 Then
                If e.Item.Selected Then
                    e.Graphics.FillRectangle(bkg, e.Bounds)
                Else
                    e.DrawBackground()
                End If
                e.Graphics.DrawString(e.SubItem.Text, Me.lvLitho.Font, Brushes.Black, e.Bounds, stringFormat)
            End If
            If e.ColumnIndex = 1 Then
                e.Graphics.FillRectangle(del, e.Bounds)
                e.Graphics.DrawRectangle(pen, e.Bounds)
                r.Width -= 8
                r.X += 8
                r.Y += 2
                e.Graphics.DrawString(e.SubItem.Text, Me.lvLitho.Font, Brushes.White, r, stringFormat)
            End If

        Catch ex As Exception
        Finally
            stringFormat.Dispose()
            bkg.Dispose()
            del.Dispose()
            pen.Dispose()
        End Try

    End Sub
End Class
