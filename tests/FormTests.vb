''' <summary>frmMain as the program starts it, driven by real X input.</summary>
Public Class FormTests

    ''' <summary>
    ''' Station's App.ini names three line/deco buttons, L1D1, L1D2 and L2D1, and AktLinie=2 given
    ''' here picks the second; the icon, log file and export folder are checked before the bar.
    ''' </summary>
    <Fact>
    Public Sub StartReadsAppIniAndLaysOutTheBar()
        Dim st As New Station("AktLinie=2")
        st.Run(Sub()
                   Dim f As frmMain = st.Form
                   Assert.Equal(16, f.Icon.Width)
                   Assert.True(File.Exists(Path.Combine(st.Dir, "app.log")))
                   Assert.True(Directory.Exists(Path.Combine(st.Dir, "export")))
                   Assert.Equal({"L1D1", "L1D2", "L2D1"}, {f.btnLiDe1.Text, f.btnLiDe2.Text, f.btnLiDe3.Text})
                   ' Only three PrgLineDecoN keys exist, so the fourth button stays hidden.
                   Assert.True(f.btnLiDe3.Visible)
                   Assert.False(f.btnLiDe4.Visible)
                   ' The status label shows PrgStat1_2 rather than PrgStat1_1, and the number
                   ' label joins PrgStat2_1 with lfdnr=0.
                   Assert.Equal({"Linie", "Deco", "Litho", "Export", "Nr.0"}, {f.lblLinie.Text, f.lblDeco.Text, f.lblLitho.Text, f.lblStatus1.Text, f.lblStatus2.Text})
                   ' AktLinie=2 colours the second button green and leaves the others white.
                   Assert.Equal(Color.Green, f.btnLiDe2.BackColor)
                   Assert.Equal(Color.White, f.btnLiDe1.BackColor)
                   ' PrgPos "links": a column 256 px wide at the left edge, the buttons in two columns.
                   Assert.Equal(256, f.Width)
                   Assert.Equal(New Point(0, 0), f.Location)
                   ' The same top for buttons 1 and 2, and a lower one for button 3, is how the
                   ' two columns are checked.
                   Assert.Equal(f.btnLiDe1.Top, f.btnLiDe2.Top)
                   Assert.True(f.btnLiDe3.Top > f.btnLiDe1.Top)
               End Sub)
    End Sub

    <Fact>
    Public Sub LineButtonTurnsGreenAndIsSaved()
        Dim st As New Station()
        st.Run(Sub()
                   ' PerformClick runs the click handler without X input; the choice is saved as
                   ' the button's index, 3.
                   st.Form.btnLiDe3.PerformClick()
                   Assert.Equal(Color.Green, st.Form.btnLiDe3.BackColor)
                   Assert.Equal(Color.White, st.Form.btnLiDe1.BackColor)
                   Assert.Equal("3", st.Ini("AktLinie"))
               End Sub)
    End Sub

    <Fact>
    Public Sub TypedLithoNumberIsSavedAndTooLongOneRefused()
        Dim st As New Station("PrgLithoNr0=500")
        st.Run(Sub()
                   Dim f As frmMain = st.Form
                   ' A real click into the litho box pauses export: the panel turns red, Timer1
                   ' stops, and the history list shows 500 first.
                   Station.Click(f.txtLitho, 5, 5)
                   Assert.Equal(Color.Red, f.PanelStatus.BackColor)
                   Assert.False(f.Timer1.Enabled)
                   Assert.Equal("500", f.lvLitho.Items(0).Text)
                   ' The test expects the typed '-' and '/' to be dropped while the letters keep
                   ' their case.
                   Station.Xdo("type 12-a/B")
                   Assert.Equal("12aB", f.txtLitho.Text)
                   ' Return saves the number as PrgLithoNr and puts it first in the history, so
                   ' 500 moves to slot 1; the panel turns green and the timer restarts.
                   Station.Xdo("key Return")
                   Assert.Equal("12aB", st.Ini("PrgLithoNr"))
                   Assert.Equal({"12aB", "500", ""}, {st.Ini("PrgLithoNr0"), st.Ini("PrgLithoNr1"), st.Ini("PrgLithoNr2")})
                   Assert.Equal(Color.Green, f.txtLitho.BackColor)
                   Assert.Equal(Color.Green, f.PanelStatus.BackColor)
                   Assert.True(f.Timer1.Enabled)

                   Station.Click(f.txtLitho, 5, 5)
                   ' Twenty-one characters are set directly rather than typed; on Return the test
                   ' expects an error box, focus kept in the box, and neither the setting nor the
                   ' list changed.
                   f.txtLitho.Text = New String("7"c, 21)
                   Station.Xdo("key Return")
                   Assert.Contains("Fehlerhafte Eingabe", st.Boxes)
                   Assert.Same(f.txtLitho, f.ActiveControl)
                   Assert.Equal("12aB", st.Ini("PrgLithoNr"))
                   Assert.Equal("", st.Ini("PrgLithoNr2"))
                   Assert.Equal(2, f.lvLitho.Items.Count)
                   Assert.NotEqual(Color.Green, f.txtLitho.BackColor)
               End Sub)
    End Sub

    <Fact>
    Public Sub HistoryKeepsTenSortedNumbers()
        ' Ten entries, 10 to 19, fill every history slot from PrgLithoNr0 to PrgLithoNr9.
        Dim st As New Station(Enumerable.Range(0, 10).Select(Function(i) "PrgLithoNr" & i & "=" & (i + 10)).ToArray())
        st.Run(Sub()
                   st.Form.txtLitho.Text = "05"
                   st.Form.btnLitho.PerformClick()
                   ' The highest-sorting number, 19, makes room for the new one.
                   Assert.Equal("05", st.Ini("PrgLithoNr0"))
                   ' With 05 first and 19 gone, the sorted rest, 10 to 18, end with 18 in slot 9.
                   Assert.Equal("18", st.Ini("PrgLithoNr9"))
               End Sub)
    End Sub

    <Fact>
    Public Sub HistoryNumberIsPickedDeletedAndCleared()
        ' The current number 333 is also the last of three history entries.
        Dim st As New Station("PrgLithoNr=333", "PrgLithoNr0=111", "PrgLithoNr1=222", "PrgLithoNr2=333")
        st.Run(Sub()
                   Dim f As frmMain = st.Form
                   Station.Click(f.txtLitho, 5, 5)
                   ' Clicking the middle of row 1 takes its number, 222, into the box and saves it
                   ' as the current number.
                   Dim row As Rectangle = f.lvLitho.Items(1).Bounds
                   Station.Click(f.lvLitho, 20, row.Top + row.Height \ 2)
                   Assert.Equal("222", f.txtLitho.Text)
                   Assert.Equal("222", st.Ini("PrgLithoNr"))

                   row = f.lvLitho.Items(0).Bounds
                   ' A click 168 px in on row 0 deletes 111, and 222 and 333 move up one slot.
                   Station.Click(f.lvLitho, 150 + 18, row.Top + row.Height \ 2)
                   Assert.Equal({"222", "333", ""}, {st.Ini("PrgLithoNr0"), st.Ini("PrgLithoNr1"), st.Ini("PrgLithoNr2")})

                   ' btnHist empties the list and blanks all ten history keys.
                   f.btnHist.PerformClick()
                   Assert.Empty(f.lvLitho.Items)
                   Assert.All(Enumerable.Range(0, 10), Sub(i) Assert.Equal("", st.Ini("PrgLithoNr" & i)))
               End Sub)
    End Sub

    <Fact>
    Public Sub DatabaseSizeIsWatched()
        ' With DbSize=1 the fresh database passes, but a file of 1000001 bytes fails, and so does
        ' a missing file.
        Dim st As New Station("DbSize=1")
        Dim db As String = Path.Combine(st.Dir, "I9500.db")
        st.Run(Sub()
                   Dim f As frmMain = st.Form
                   Assert.True(f.CheckDB())
                   Assert.Empty(st.Boxes)
                   Using fs As FileStream = File.OpenWrite(db)
                       fs.SetLength(1000001)
                   End Using
                   Assert.False(f.CheckDB())
                   File.Delete(db)
                   Assert.False(f.CheckDB())
                   ' The DbTimer repeats the check and warns.
                   f.DbTimer.Interval = 100
                   Station.Pump(500)
                   Assert.Contains("Warnung", st.Boxes)
               End Sub)
    End Sub

    <Fact>
    Public Sub CloseAsksFirst()
        Dim st As New Station()
        st.Run(Sub()
                   ' CloseAnswer is what Station gives the Programm beenden box; No must keep the
                   ' form open, and Yes closes it.
                   st.CloseAnswer = DialogResult.No
                   st.Form.Close()
                   Station.Pump(200)
                   Assert.Contains("Programm beenden", st.Boxes)
                   Assert.True(st.Form.Visible)
                   st.CloseAnswer = DialogResult.Yes
                   st.Form.Close()
                   Station.Pump(200)
                   Assert.False(st.Form.Visible)
               End Sub)
    End Sub

    <Fact>
    Public Sub LogKeepsLinesAtOrBelowLogLevel()
        ' LogLevel=2 keeps the level-2 line and drops the level-3 one, so ErrorNormal's line is
        ' the second of two.
        Dim st As New Station("LogLevel=2")
        st.Run(Sub()
                   logadd("zwei", 2)
                   logadd("drei", 3)
                   ErrorNormal("weiter", "Test")
                   Dim log As String() = File.ReadAllLines(Path.Combine(st.Dir, "app.log"))
                   Assert.Matches("^\d\d\.\d\d\.\d{4} \d\d:\d\d:\d\d: zwei$", log(0))
                   Assert.Equal(2, log.Length)
                   Assert.EndsWith(": Fehler: Test, weiter", log(1))
                   Assert.True(st.Form.Visible)
                   ' ErrorKrit logs a Kritisch line, shows its box, then asks to end the program;
                   ' the default Yes answer closes the form.
                   ErrorKrit("Ende", "INI Datei nicht lesbar")
                   Station.Pump(200)
                   Assert.EndsWith(": Kritisch: INI Datei nicht lesbar, Ende", File.ReadAllLines(Path.Combine(st.Dir, "app.log")).Last)
                   Assert.Equal({"Test", "INI Datei nicht lesbar", "Programm beenden"}, st.Boxes)
                   Assert.False(st.Form.Visible)
               End Sub)
    End Sub
End Class

