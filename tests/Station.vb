Imports System.Threading
Imports Mono.Data.Sqlite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A station for one test: a temp folder with its own App.ini and report database, and frmMain
''' shown on an STA thread under the X display. Every message box that comes up is answered and
''' its title noted.
''' </summary>
Friend Class Station
    Public ReadOnly Dir As String
    Public ReadOnly Boxes As New List(Of String)
    Public CloseAnswer As DialogResult = DialogResult.Yes
    Public Form As frmMain

    Public Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))

    ''' <summary>Settings given here come before, and so win over, the defaults below.</summary>
    Public Sub New(ParamArray settings() As String)
        Dir = Path.Combine(Path.GetTempPath(), "lvs" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Dir)
        Sql(File.ReadAllText(Path.Combine(Root, "stubs", "I9500.sql")))
        File.WriteAllLines(IniPath, {"[LVS Export]"}.Concat(settings).Concat({
            "LogDatei=" & Dir & "/app.log", "LogLevel=1", "ExportPfad=" & Dir & "/export/", "lfdnr=0",
            "I9500Mdb=" & Dir & "/I9500.db", "I9500Exe=/bin/true", "I9500Name=no-such-verifier",
            "Separator=;", "Dezimal=.", "PrgPos=links", "PrgLitho=Litho", "PrgLine=Linie", "PrgDeco=Deco",
            "PrgStat1_1=Pause", "PrgStat1_2=Export", "PrgStat2_1=Nr.",
            "PrgLineDeco1=L1D1", "PrgLineDeco2=L1D2", "PrgLineDeco3=L2D1", "CSVLine1=1", "CSVDeco1=1",
            "CSVLine2=1", "CSVDeco2=2", "CSVLine3=2", "CSVDeco3=1"}))
    End Sub

    Public ReadOnly Property IniPath As String
        Get
            Return Path.Combine(Dir, "App.ini")
        End Get
    End Property

    Public Function Ini(key As String) As String
        Return New IniFile(IniPath).GetString("LVS Export", key, Nothing)
    End Function

    ''' <summary>Runs SQL on the report database, with the values @0, @1, ...</summary>
    Public Sub Sql(text As String, ParamArray values() As Object)
        Using conn As New SqliteConnection("Data Source=" & Path.Combine(Dir, "I9500.db"))
            conn.Open()
            Using cmd As New SqliteCommand(text, conn)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@" & i, values(i))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>Adds a report taken at 2026-12-15 17:00, with ReportData rows "Name=Value" in order.</summary>
    Public Sub Report(id As Integer, ParamArray fields() As String)
        Sql("INSERT INTO Reports VALUES (@0, '2026-12-15 16:00:00', '2026-12-15 17:00:00', '', '')", id)
        For i As Integer = 0 To fields.Length - 1
            Dim nv As String() = fields(i).Split({"="c}, 2)
            Sql("INSERT INTO ReportData VALUES (@0, 1, @1, @2, @3)", id, i, nv(0), nv(1))
        Next
    End Sub

    ''' <summary>Shows frmMain with this App.ini, runs the test on its thread, then disposes it.</summary>
    Public Sub Run(test As Action)
        Dim failure As Exception = Nothing
        Dim ui As New Thread(Sub()
                                 Dim answer As New Windows.Forms.Timer() With {.Interval = 50}
                                 AddHandler answer.Tick, AddressOf AnswerBoxes
                                 answer.Start()
                                 Try
                                     Form = New frmMain()
                                     Form.AppIniFile = New IniFile(IniPath)
                                     Form.Show()
                                     Pump(200)
                                     test()
                                 Catch ex As Exception
                                     failure = ex
                                 Finally
                                     answer.Dispose()
                                     Form.Dispose()
                                 End Try
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        ui.Join()
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    Private Sub AnswerBoxes(sender As Object, e As EventArgs)
        For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
            If box.GetType().Name = "MessageBoxForm" AndAlso box.Visible Then
                Boxes.Add(box.Text)
                box.DialogResult = If(box.Text = "Programm beenden", CloseAnswer, DialogResult.OK)
            End If
        Next
    End Sub

    ''' <summary>Handles the program's events for the given time.</summary>
    Public Shared Sub Pump(ms As Integer)
        Dim until As Date = Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            Thread.Sleep(10)
        Loop While Now < until
    End Sub

    ''' <summary>Real X input through xdotool, while the program handles its events.</summary>
    Public Shared Sub Xdo(args As String)
        Dim p As Process = Process.Start("xdotool", args)
        Do Until p.HasExited
            Pump(10)
        Loop
        Pump(100)
    End Sub

    ''' <summary>Clicks the control at the point x, y of its client area.</summary>
    Public Shared Sub Click(c As Control, x As Integer, y As Integer)
        Dim p As Point = c.PointToScreen(New Point(x, y))
        Xdo("mousemove " & p.X & " " & p.Y & " sleep 0.1 click 1")
    End Sub
End Class
