''' <summary>Reports of the database exported to CSV on the timer, and the rules they rest on.</summary>
Public Class ExportTests

    Private Shared ReadOnly Header As String() = GetRepFelder(";").Split(";"c)

    ''' <summary>The count columns of the named header in report n's row of file prefix &amp; n.</summary>
    Private Shared Function Columns(st As Station, prefix As String, n As Integer, name As String, count As Integer) As String()
        Dim row As String() = File.ReadAllLines(Path.Combine(st.Dir, "export", prefix & n & ".csv"))(1).Split(";"c)
        Return row.Skip(Array.IndexOf(Header, name)).Take(count).ToArray()
    End Function

    <Fact>
    Public Sub NewReportsAreExportedOnTheTimer()
        Dim st As New Station("AktLinie=2", "PrgLithoNr=L42")
        st.Run(Sub()
                   ' A station clock with AM/PM.
                   Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
                   st.Form.Timer1.Interval = 100
                   ' An empty Reports table exports nothing.
                   Station.Pump(500)
                   Assert.Equal("0", st.Ini("lfdnr"))
                   st.Report(1, "Symbology=GS1 Data Matrix", "Decoded text=(01)09501101530003", "Overall grade=3.5/10/660*")
                   st.Report(2, "Symbology=QR Code", "Decoded text=hello", "Overall grade=4.0/10/660")
                   Station.Pump(1500)
                   Assert.Equal("2", st.Ini("lfdnr"))
                   Assert.Equal("Nr.2", st.Form.lblStatus2.Text)
                   Dim lines As String() = File.ReadAllLines(Path.Combine(st.Dir, "export", "GS1_datamatrix1.csv"))
                   Assert.Equal(String.Join(";", Header), lines(0))
                   Dim row As String() = lines(1).Split(";"c)
                   Assert.Equal({"1", "2", "L42", "12/15/2026", "5:00:00 PM", "GS1 Data Matrix", "(01)09501101530003", "3.5", "10", "660", ""}, row.Take(11))
                   Assert.Equal(Header.Length, row.Length)
                   Assert.Equal("QR Code", Columns(st, "qr", 2, "Symbology", 1)(0))
                   Assert.Contains("ID 2 exportiert nach", File.ReadAllText(Path.Combine(st.Dir, "app.log")))
               End Sub)
    End Sub

    <Fact>
    Public Sub ValuesAreConvertedByTheAnsiRules()
        Dim st As New Station("Dezimal=,")
        st.Report(1, "Symbology=Data Matrix", "Overall grade=3.5/10/660*", "Xdim=10 mils 95%", "Edge determ=FAIL",
                  "Edge determ (failures reduced overall grade)=PASS", "Minimum EC=FAIL 12%", "Quiet zone=62%",
                  "Contrast=3.5 (A) 78%", "Modulation=2.5 (B)")
        st.Report(2, "Symbology=Data Matrix", "Overall grade=2.5/06/W", "Xdim=10.0 mils", "Minimum EC=PASS")
        st.Report(3, "Symbology=Data Matrix", "Overall grade=3.0 (B)", "Xdim=0.330mm", "Minimum EC=62%")
        st.Report(4, "Symbology=Data Matrix", "Xdim=10 mils")
        st.Run(Sub()
                   For n As Integer = 1 To 4
                       Assert.True(exportreport(n))
                   Next
                   ' Overall grade: the slash form, W for 100, the letter form, and none.
                   Assert.Equal({"3,5", "10", "660", ""}, Columns(st, "datamatrix", 1, "Overall grade", 4))
                   Assert.Equal({"2,5", "6", "100", ""}, Columns(st, "datamatrix", 2, "Overall grade", 4))
                   Assert.Equal({"", "", "", "2"}, Columns(st, "datamatrix", 3, "Overall grade", 4))
                   Assert.Equal({"", "", "", ""}, Columns(st, "datamatrix", 4, "Overall grade", 4))
                   ' Xdim in mils with a percent, in mils, in mm, and in mils with a short number.
                   Assert.Equal({"0,25", "0,95"}, Columns(st, "datamatrix", 1, "Xdim", 2))
                   Assert.Equal({"0,25", ""}, Columns(st, "datamatrix", 2, "Xdim", 2))
                   Assert.Equal({"0,33", ""}, Columns(st, "datamatrix", 3, "Xdim", 2))
                   Assert.Equal({"0,25", ""}, Columns(st, "datamatrix", 4, "Xdim", 2))
                   ' PASS/FAIL with a percent and without, and a bare percent that counts as a pass.
                   Assert.Equal({"0", "0,12"}, Columns(st, "datamatrix", 1, "Minimum EC", 2))
                   Assert.Equal({"1", ""}, Columns(st, "datamatrix", 2, "Minimum EC", 2))
                   Assert.Equal({"1", "0,62"}, Columns(st, "datamatrix", 3, "Minimum EC", 2))
                   ' RepGetField matches a prefix, case ignored, and the last matching row wins.
                   Assert.Equal({"1"}, Columns(st, "datamatrix", 1, "Edge determ", 1))
                   Assert.Equal({"1"}, Columns(st, "datamatrix", 1, "Quiet zone", 1))
                   ' ansi3 takes three tokens, and no other count.
                   Assert.Equal({"3,5", "1", "0,78"}, Columns(st, "datamatrix", 1, "Contrast", 3))
                   Assert.Equal({"", "", ""}, Columns(st, "datamatrix", 1, "Modulation", 3))
               End Sub)
    End Sub

    <Fact>
    Public Sub FailedWriteShowsAMessageAndStopsThePass()
        Dim st As New Station()
        st.Report(1, "Symbology=Code 128", "Overall grade=4.0/10/660")
        st.Run(Sub()
                   Assert.True(exportcsv("Code 128", 7, "h", "d"))
                   Assert.True(File.Exists(Path.Combine(st.Dir, "export", "unknown7.csv")))
                   ' A file where the export folder should be.
                   Directory.Delete(Path.Combine(st.Dir, "export"), True)
                   File.WriteAllText(Path.Combine(st.Dir, "export"), "")
                   Assert.False(exportcsv("Code 128", 8, "h", "d"))
                   st.Form.Timer1.Interval = 100
                   Station.Pump(1000)
                   Assert.Contains("Export Fehler", st.Boxes)
                   Assert.Equal("0", st.Ini("lfdnr"))
               End Sub)
    End Sub
End Class
