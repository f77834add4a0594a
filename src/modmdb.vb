' Turns one report stored in an OleDb database into a delimited text row and appends it, with a
' header row, to a CSV file. exportreport reads the report's own row from Reports and its
' name/value parameters from ReportData. It looks each parameter up with RepGetField and converts
' the text with the ansi helpers into numbers, grade digits and pass/fail flags, formatted with
' the module-level culture. Line, deco, litho, date and time columns are then put in front,
' GetRepFelder supplies a header whose columns line up with them by position, and exportcsv
' appends both lines to a file named from the symbology and report ID. GetMaxRNr separately
' returns the highest report ID.
Imports System.Data.OleDb
Imports System.Globalization
Module modmdb
    ''' <summary>
    ''' Output culture for every number the helpers format: exportreport sets it to en-US, or de-DE
    ''' when expdecimal is a comma, so 0.85 is written "0.85" or "0,85". Until exportreport has run
    ''' it is Nothing, and Double.ToString with a null provider falls back to the current culture.
    ''' </summary>
    Dim culture As CultureInfo
    ''' <summary>
    ''' Returns the highest ReportID, or 0 while Reports is empty (Max then gives NULL). The aggregate
    ''' yields a single row, so the loop assigns once.
    ''' </summary>
    Public Function GetMaxRNr() As Integer
        ' A NULL Max comes back as DBNull, whose ToString is "", and Val("") is 0, so the
        ' empty-table case needs no separate check.
        GetMaxRNr = 0
        Dim cQuery As String
        Dim CMD As OleDbCommand
        Dim RS As OleDbDataReader
        cQuery = "SELECT Max(ReportID) AS RNr "
        cQuery = cQuery & "FROM Reports "
        Using Conn As New OleDbConnection(MDBConnString)
            CMD = New OleDbCommand(cQuery, Conn)
            Conn.Open()
            RS = CMD.ExecuteReader
            Do While RS.Read
                GetMaxRNr = Val(RS.Item(0).ToString)
            Loop
            RS.Close()
        End Using
    End Function
    ''' <summary>
    ''' Header row for the CSV. Names repeat where exportreport writes several columns for one
    ''' parameter, such as four for Overall grade and three for Contrast. Columns are matched to
    ''' values only by position, so adding, removing or moving a name needs the same change to the
    ''' value order in exportreport.
    ''' </summary>
    Public Function GetRepFelder(Separator As String) As String
        GetRepFelder = "Line number" & Separator & "Deco number" & Separator & "Lithonumber" & Separator & "Date" & Separator & "Time" & Separator & "Symbology" & Separator & "Decoded text" & Separator & "Overall grade" & Separator & "Overall grade" & Separator & "Overall grade" & Separator & "Overall grade" & Separator & "Xdim" & Separator & "Xdim" & Separator & "Edge determ" & Separator & "Min Reflect" & Separator & "Minimum EC" & Separator & "Minimum EC" & Separator & "Decode" & Separator & "Quiet zone" & Separator & "Contrast" & Separator & "Contrast" & Separator & "Contrast" & Separator & "Modulation" & Separator & "Modulation" & Separator & "Modulation" & Separator & "Decodability" & Separator & "Decodability" & Separator & "Decodability" & Separator & "Defects" & Separator & "Defects" & Separator & "Defects" & Separator & "Blemish" & Separator & "Blemish" & Separator & "Blemish" & Separator & "Rmin" & Separator & "Rmax" & Separator & "GT" & Separator & "Bar height" & Separator & "Bar growth" & Separator & "Human Readable" & Separator & "Edge determ (failures reduced overall grade)" & Separator & "Version" & Separator & "Cell size" & Separator & "Axial nonuniformity" & Separator & "Axial nonuniformity" & Separator & "Axial nonuniformity" & Separator & "Grid nonuniformity" & Separator & "Grid nonuniformity" & Separator & "Grid nonuniformity" & Separator & "Unused EC" & Separator & "Unused EC" & Separator & "Unused EC" & Separator & "Fixed pattern damage" & Separator & "Fixed pattern damage" & Separator & "Segment A1" & Separator & "Segment A1" & Separator & "Segment A2" & Separator & "Segment A2" & Separator & "Segment A3" & Separator & "Segment A3" & Separator & "Segment B1" & Separator & "Segment B1" & Separator & "Segment B2" & Separator & "Segment B2" & Separator & "Segment C" & Separator & "Segment C" & Separator & "Format info" & Separator & "Format info" & Separator & "Cell height" & Separator & "Cell width" & Separator & "Angle" & Separator & "X print growth" & Separator & "Y print growth" & Separator & "Total CW" & Separator & "Data CW" & Separator & "Corrections" & Separator & "Size" & Separator & "Referenz" & Separator & "Decodierter Text" & Separator & "Winkel 45" & Separator & "Winkel 117" & Separator & "Winkel 189" & Separator & "Winkel 261" & Separator & "Winkel 333" & Separator & "Quiet zone (failures reduced overall grade)" & Separator & "L1 (left of L finder)" & Separator & "L2 (bottom of L finder)" & Separator & "QZL1 (left quiet zone)" & Separator & "QZL2 (bottom quiet zone)" & Separator & "CTR (clock track regularity)" & Separator & "CTD (clock track damage)" & Separator & "SFP (solid fixed pattern)" & Separator & "OCTASA (overall clock track and solid area)" & Separator & "AG (average grade)" & Separator & "TR (transition ratio)" & Separator & "L1 Angle"
    End Function
    ''' <summary>
    ''' Appends repfelder and then repdaten as two lines to a CSV file and returns True, or shows
    ''' and logs the error and returns False. The StreamWriter opens in append mode, so exporting
    ''' the same report ID again adds another header and data pair to the existing file instead of
    ''' replacing it.
    ''' </summary>
    Public Function exportcsv(symbology As String, rnr As Integer, repfelder As String, repdaten As String) As Boolean
        On Error GoTo lbl_CSVError
        Dim cFilePath As String = "unknown"
        ' Only the prefix depends on the symbology; both EAN spellings share "GS1_ean", and any
        ' other text keeps "unknown". For example, "QR Code" with rnr 42 gives exportpfad &
        ' "qr42.csv".
        Select Case symbology
            Case "EAN/JAN-13"
                cFilePath = "GS1_ean"
            Case "EAN-13"
                cFilePath = "GS1_ean"
            Case "GS1 QR Code"
                cFilePath = "GS1_qr"
            Case "GS1 Data Matrix"
                cFilePath = "GS1_datamatrix"
            Case "QR Code"
                cFilePath = "qr"
            Case "Data Matrix"
                cFilePath = "datamatrix"
            Case Else

        End Select
        'set the path name and file name
        cFilePath = exportpfad & cFilePath & rnr.ToString() & ".csv"

        'create file 
        Using objSW As New System.IO.StreamWriter(cFilePath, True)
            'write headers
            objSW.WriteLine(repfelder)
            'write values       
            objSW.WriteLine(repdaten)

        End Using
        ' Str puts a leading space before non-negative numbers, so Trim turns " 42" into "42" for
        ' the log text.
        Call logadd("ID " & Trim(Str(rnr)) & " exportiert nach " & cFilePath, 1)
        exportcsv = True
        Exit Function
' Any runtime error from the On Error line onward lands here, including a failed file open or
' write. The message box waits for the user before the error is logged and False is returned.
lbl_CSVError:
        MsgBox("CSV Export Error: " & vbCrLf & cFilePath & vbCrLf & Err.Number & " (" & Err.Description & ")")
        Call logadd("CSV Export Error: " & vbCrLf & cFilePath & vbCrLf & Err.Number & " (" & Err.Description & ")", 1)
        exportcsv = False
    End Function
    ''' <summary>
    ''' Builds and exports the CSV row for report rnr and returns the result of the last exportcsv
    ''' call, or False when Reports has no row with that ID. Conversion failures in the parsing
    ''' below are not caught here, so they reach the caller as exceptions.
    ''' </summary>
    Public Function exportreport(rnr As Long) As Boolean
        Dim tblbez As String
        Dim tblbezrep As String
        tblbez = "tblReport"
        tblbezrep = "tblRepData"
        Dim query As String
        query = "SELECT * FROM " & tblbez
        Dim erg As Boolean
        erg = False
        Dim rs As DataRow
        Dim exportdaten As String
        Dim exportfelder As String

        'Download report
        culture = CultureInfo.CreateSpecificCulture("en-US")
        ' Only the output separator is chosen here. Parsing of input strings by implicit
        ' conversion still follows the thread's current culture.
        If expdecimal = "," Then
            culture = CultureInfo.CreateSpecificCulture("de-DE")
        End If

        ' Str(rnr) gives " 42" for 42. The extra space is harmless in the WHERE clause.
        query = "SELECT ReportID, GmtTime, LclTime, OverallGrade, DecodedText "
        query = query & "FROM Reports "
        query = query & "WHERE ReportID = " & Str(rnr)
        Dim RepDS As New DataSet

        Dim conn As New OleDb.OleDbConnection(MDBConnString)
        conn.Open()

        Dim Cmd As New OleDbCommand(query, conn)
        Dim adaptR As New OleDbDataAdapter(Cmd)
        adaptR.Fill(RepDS, tblbez)
        conn.Close()

        Dim tblRep As DataTable
        tblRep = RepDS.Tables(tblbez)

        ' RepUpdate always removes its table before filling it, and DataTableCollection.Remove
        ' throws when no table has that name, so an empty placeholder must exist before the first
        ' call.
        RepDS.Tables.Add(tblbezrep)
        Dim strau As String
        Dim feldsymbology As String
        ' One pass per Reports row with this ID. Each pass queries the parameters again and writes
        ' its own pair of lines.
        For Each rs In tblRep.Rows

            query = "SELECT ParameterName, ParameterValue "
            query = query & "FROM ReportData "
            query = query & "WHERE ReportID = " & Str(rnr) & " "
            query = query & "ORDER BY Category, Sequence"
            ' The parameter rows come back in Category, Sequence order. That order matters because
            ' RepGetField keeps the last matching row.
            Call RepUpdate(query, tblbezrep, RepDS)
            'set variables for export
            strau = RepGetField("Symbology", tblbezrep, RepDS)
            ' Kept apart from strau, which is reused for every later field, because exportcsv
            ' needs the symbology to pick the file name.
            feldsymbology = strau
            exportdaten = expquote + strau.Trim + expquote 'Symbology
            strau = RepGetField("Decoded text", tblbezrep, RepDS)
            exportdaten = exportdaten & expfilesep & expquote & strau.Trim & expquote 'Decoded text
            strau = RepGetField("Overall grade", tblbezrep, RepDS)
            Dim strleft As String
            Dim strmiddle As String
            Dim strright As String
            Dim sname As String
            strleft = ""
            strmiddle = ""
            strright = ""
            sname = ""
            Dim arrstr() As String
            Dim arrstr2() As String
            arrstr = strau.Split(" ")
            ' A single token such as "3.5/10/660*" splits on "/" into "3.5", "10" and "660". A
            ' right part of "W" becomes "100", and "*" is dropped before conversion. Fewer than
            ' three parts, or no Overall grade row, leaves all three empty.
            If arrstr.GetUpperBound(0) = 0 Then

                If arrstr(0).Length > 0 AndAlso Char.IsDigit(arrstr(0), 0) = True Then
                    arrstr2 = arrstr(0).Split("/")
                    If arrstr2.GetUpperBound(0) >= 2 Then
                        ' Implicit string-to-number conversion. A part such as "n/a" throws
                        ' InvalidCastException, which leaves the loop and exportreport.
                        Dim temp As Double = arrstr2(0).Trim

                        strleft = temp.ToString("#0.0", culture)

                        Dim temp1 As Integer = arrstr2(1)

                        strmiddle = temp1.ToString.Trim
                        If arrstr2(2) = "W" Then
                            strright = "100"
                        Else
                            ' The integer result is stored back into a string, so "660*" ends up
                            ' as "660".
                            strright = CInt(arrstr2(2).Replace("*", "").Trim)
                        End If
                    End If
                End If
            End If
            ' A two-token value yields only the fourth column. For example, "x (B)" has "(B)"
            ' stripped to "B", which ansizen maps to "2", and the three numeric columns stay
            ' empty.
            If arrstr.GetUpperBound(0) = 1 Then
                Call ansizen(arrstr(1).Replace("(", "").Replace(")", ""), sname)
            End If
            ' Four columns: score with one decimal, middle part, right part, and the letter grade
            ' as a digit.
            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote & expfilesep & expquote & strmiddle & expquote & expfilesep & expquote & strright & expquote & expfilesep & expquote & sname & expquote 'overall grade

            strau = RepGetField("Xdim", tblbezrep, RepDS)
            strleft = ""
            strmiddle = ""
            arrstr = strau.Split(" ")
            ' Branches on token count. One token is taken as millimetres, two tokens as
            ' millimetres plus percentage or as mils, and three as mils plus percentage. Any other
            ' count leaves both columns empty.
            Select Case arrstr.GetUpperBound(0)
                Case 0
                    Call ansimm(arrstr(0), strleft)
                Case 1
                    ' Compares the two characters before the last one, so a first token like
                    ' "0.330mm," counts as millimetres; one shorter than three characters, like
                    ' "10", does not. Otherwise the value is read as mils only when the second
                    ' token is "mils".
                    If (arrstr(0).Length > 2 AndAlso arrstr(0).Substring(arrstr(0).Length - 3, 2) = "mm") Then
                        Call ansimm(arrstr(0), strleft)
                        Call ansiprz(arrstr(1), strmiddle)
                    Else
                        If (arrstr(1) = "mils") Then
                            Call ansimils(arrstr(0), strleft)
                        End If
                    End If
                ' For example, "13.0 mils x%" gives 13.0 × 0.0254 = 0.3302, written as "0.33",
                ' plus the third token as a fraction of 100.
                Case 2
                    If (arrstr(1) = "mils") Then
                        Call ansimils(arrstr(0), strleft)
                        Call ansiprz(arrstr(2), strmiddle)
                    End If
            End Select
            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote & expfilesep & expquote & strmiddle & expquote 'Xdim
            ' RepGetField matches by case-insensitive prefix, so "Edge determ" also matches a row
            ' named "Edge determ (failures reduced overall grade)". Whichever of them comes last
            ' in query order supplies the value.
            strau = RepGetField("Edge determ", tblbezrep, RepDS)
            Call ansipassfail(strau, strleft)
            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote 'Edge determ
            strau = RepGetField("Min Reflect", tblbezrep, RepDS)
            Call ansipassfail(strau, strleft)
            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote 'Min Reflect
            ' "PASS 62%" gives flag "1" and "0.62". A value without a PASS/FAIL prefix, such as
            ' "45%", is taken as a percentage with the flag forced to "1", giving "1" and "0.45".
            ' An empty value gives two empty columns.
            strau = RepGetField("Minimum EC", tblbezrep, RepDS)
            strleft = ""
            strmiddle = ""
            If strau.Length > 0 Then
                Call ansipassfail(strau, strleft)
                If strleft = "1" Or strleft = "0" Then
                    arrstr = strau.Split(" ")
                    If arrstr.GetUpperBound(0) > 0 Then
                        Call ansiprz(arrstr(1), strmiddle)
                    End If
                Else
                    strleft = "1"
                    Call ansiprz(strau.Split(" ")(0), strmiddle)
                End If
            End If
            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote & expfilesep & expquote & strmiddle & expquote 'Minimum EC
            ' By the same prefix rule, "Decode" also matches a "Decoded text" row, and the last
            ' match in query order is the one tested for PASS/FAIL.
            strau = RepGetField("Decode", tblbezrep, RepDS)
            Call ansipassfail(strau, strleft)
            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote 'Decode
            strau = RepGetField("Quiet Zone", tblbezrep, RepDS)
            strleft = ""
            strmiddle = ""
            If strau.Length > 0 Then
                Call ansipassfail(strau, strleft)
                If strleft = "1" Or strleft = "0" Then
                    arrstr = strau.Split(" ")
                    If arrstr.GetUpperBound(0) > 0 Then
                        Call ansiprz(arrstr(1), strmiddle)
                    End If
                Else
                    strleft = "1"
                    Call ansiprz(strau.Split(" ")(0), strmiddle)
                End If
            End If
            ' Only the pass/fail flag is written, matching the single Quiet zone column in the
            ' header.
            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote 'Quiet Zone 

            ' Each ansi3 parameter fills three columns: score, grade digit and percentage
            ' fraction. They are all empty unless the value has exactly three space-separated
            ' tokens.
            strau = RepGetField("Contrast", tblbezrep, RepDS)
            Call ansi3(strau, strleft, strmiddle, strright)

            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote & expfilesep & expquote & strmiddle & expquote & expfilesep & expquote & strright & expquote
            strau = RepGetField("Modulation", tblbezrep, RepDS)
            Call ansi3(strau, strleft, strmiddle, strright)

            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote & expfilesep & expquote & strmiddle & expquote & expfilesep & expquote & strright & expquote

            strau = RepGetField("Decodability", tblbezrep, RepDS)
            Call ansi3(strau, strleft, strmiddle, strright)
            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote & expfilesep & expquote & strmiddle & expquote & expfilesep & expquote & strright & expquote
            strau = RepGetField("Defects", tblbezrep, RepDS)
            Call ansi3(strau, strleft, strmiddle, strright)
            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote & expfilesep & expquote & strmiddle & expquote & expfilesep & expquote & strright & expquote
            strau = RepGetField("Blemish", tblbezrep, RepDS)
            Call ansi3(strau, strleft, strmiddle, strright)
            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote & expfilesep & expquote & strmiddle & expquote & expfilesep & expquote & strright & expquote

            ' Percent values are written as fractions, so "75%" becomes "0.75".
            strau = RepGetField("Rmin", tblbezrep, RepDS)
            Call ansiprz(strau, strleft)
            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote 'Rmin
            strau = RepGetField("Rmax", tblbezrep, RepDS)
            Call ansiprz(strau, strleft)
            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote 'Rmax
            strau = RepGetField("GT", tblbezrep, RepDS)
            Call ansiprz(strau, strleft)
            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote 'GT
            ' ansimm keeps only digits, dots and commas from the first token, so a unit glued to
            ' the number, as in "12.5mm", is dropped.
            strau = RepGetField("Bar height", tblbezrep, RepDS)
            Call ansimm(strau, strleft)
            exportdaten = exportdaten & expfilesep & expquote & strleft.Trim & expquote 'Bar height
            strau = RepGetField("Bar growth", tblbezrep, RepDS)
            Call ansiprz(strau, strleft)
            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote 'Bar growth
            strau = RepGetField("Human Readable", tblbezrep, RepDS)
            exportdaten = exportdaten & expfilesep & expquote & strau.Trim & expquote 'Human Readable
            ' Written as stored, apart from trimming, with no conversion.
            strau = RepGetField("Edge determ (failures reduced overall grade)", tblbezrep, RepDS)
            exportdaten = exportdaten & expfilesep & expquote & strau.Trim & expquote
            strau = RepGetField("Version", tblbezrep, RepDS)
            exportdaten = exportdaten & expfilesep & expquote & strau.Trim & expquote 'Version
            strau = RepGetField("Cell size", tblbezrep, RepDS)
            Call ansimm(strau, strleft)
            exportdaten = exportdaten & expfilesep & expquote & strleft.Trim & expquote 'Cell size
            strau = RepGetField("Axial nonuniformity", tblbezrep, RepDS)
            Call ansi3(strau, strleft, strmiddle, strright)
            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote & expfilesep & expquote & strmiddle & expquote & expfilesep & expquote & strright & expquote
            strau = RepGetField("Grid nonuniformity", tblbezrep, RepDS)
            Call ansi3(strau, strleft, strmiddle, strright)
            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote & expfilesep & expquote & strmiddle & expquote & expfilesep & expquote & strright & expquote
            strau = RepGetField("Unused EC", tblbezrep, RepDS)
            Call ansi3(strau, strleft, strmiddle, strright)
            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote & expfilesep & expquote & strmiddle & expquote & expfilesep & expquote & strright & expquote

            ' Each ansi2 parameter fills two columns: the first token as is and the second without
            ' parentheses. Both stay empty unless there are exactly two tokens.
            strau = RepGetField("Fixed pattern damage", tblbezrep, RepDS)
            Call ansi2(strau, strleft, strmiddle)
            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote & expfilesep & expquote & strmiddle & expquote
            strau = RepGetField("Segment A1", tblbezrep, RepDS)
            Call ansi2(strau, strleft, strmiddle)
            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote & expfilesep & expquote & strmiddle & expquote
            strau = RepGetField("Segment A2", tblbezrep, RepDS)
            Call ansi2(strau, strleft, strmiddle)
            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote & expfilesep & expquote & strmiddle & expquote
            strau = RepGetField("Segment A3", tblbezrep, RepDS)
            Call ansi2(strau, strleft, strmiddle)
            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote & expfilesep & expquote & strmiddle & expquote

            strau = RepGetField("Segment B1", tblbezrep, RepDS)
            Call ansi2(strau, strleft, strmiddle)
            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote & expfilesep & expquote & strmiddle & expquote
            strau = RepGetField("Segment B2", tblbezrep, RepDS)
            Call ansi2(strau, strleft, strmiddle)
            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote & expfilesep & expquote & strmiddle & expquote

            strau = RepGetField("Segment C", tblbezrep, RepDS)
            Call ansi2(strau, strleft, strmiddle)
            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote & expfilesep & expquote & strmiddle & expquote


            strau = RepGetField("Format info", tblbezrep, RepDS)
            Call ansi2(strau, strleft, strmiddle)
            exportdaten = exportdaten & expfilesep & expquote & strleft & expquote & expfilesep & expquote & strmiddle & expquote 'Format info
            strau = RepGetField("Cell height", tblbezrep, RepDS)
            Call ansimm(strau, strleft)
            exportdaten = exportdaten & expfilesep & expquote & strleft.Trim & expquote 'Cell height
            strau = RepGetField("Cell width", tblbezrep, RepDS)
            Call ansimm(strau, strleft)
            exportdaten = exportdaten & expfilesep & expquote & strleft.Trim & expquote 'Cell width
            strau = RepGetField("Angle", tblbezrep, RepDS)
            arrstr = strau.Split(" ")
            ' Only a two-token value is used. Its first token is copied unconverted.
            If arrstr.GetUpperBound(0) = 1 Then
                strleft = arrstr(0)
            Else
                strleft = ""
            End If
            exportdaten = exportdaten & expfilesep & expquote & strleft.Trim & expquote 'Angle
            strau = RepGetField("X print growth", tblbezrep, RepDS)
            Call ansiprz(strau, strleft)
            exportdaten = exportdaten & expfilesep & expquote & strleft.Trim & expquote 'X print growth
            strau = RepGetField("Y print growth", tblbezrep, RepDS)
            Call ansiprz(strau, strleft)
            exportdaten = exportdaten & expfilesep & expquote & strleft.Trim & expquote 'Y print growth
            ' Written unconverted, trimmed.
            strau = RepGetField("Total CW", tblbezrep, RepDS)
            exportdaten = exportdaten & expfilesep & expquote & strau.Trim & expquote 'Total CW
            strau = RepGetField("Data CW", tblbezrep, RepDS)
            exportdaten = exportdaten & expfilesep & expquote & strau.Trim & expquote 'Data CW
            strau = RepGetField("Corrections", tblbezrep, RepDS)
            exportdaten = exportdaten & expfilesep & expquote & strau.Trim & expquote 'Corrections
            strau = RepGetField("Size", tblbezrep, RepDS)
            exportdaten = exportdaten & expfilesep & expquote & strau.Trim & expquote 'Size
            ' These seven columns (Referenz, Decodierter Text and the five Winkel angles) are
            ' always written empty so that the later values stay under their header names.
            exportdaten = exportdaten & expfilesep & expquote & expquote 'Referenz
            exportdaten = exportdaten & expfilesep & expquote & expquote 'Decodierter Text
            'Winkel
            exportdaten = exportdaten & expfilesep & expquote & expquote
            exportdaten = exportdaten & expfilesep & expquote & expquote
            exportdaten = exportdaten & expfilesep & expquote & expquote
            exportdaten = exportdaten & expfilesep & expquote & expquote
            exportdaten = exportdaten & expfilesep & expquote & expquote
            strau = RepGetField("Quiet zone (failures reduced overall grade)", tblbezrep, RepDS)
            exportdaten = exportdaten & expfilesep & expquote & strau.Trim & expquote

            strau = RepGetField("L1 (left of L finder)", tblbezrep, RepDS)
            exportdaten = exportdaten & expfilesep & expquote & strau.Trim & expquote
            strau = RepGetField("L2 (bottom of L finder)", tblbezrep, RepDS)
            exportdaten = exportdaten & expfilesep & expquote & strau.Trim & expquote
            strau = RepGetField("QZL1 (left quiet zone)", tblbezrep, RepDS)
            exportdaten = exportdaten & expfilesep & expquote & strau.Trim & expquote
            strau = RepGetField("QZL2 (bottom quiet zone)", tblbezrep, RepDS)
            exportdaten = exportdaten & expfilesep & expquote & strau.Trim & expquote
            strau = RepGetField("CTR (clock track regularity)", tblbezrep, RepDS)
            exportdaten = exportdaten & expfilesep & expquote & strau.Trim & expquote
            strau = RepGetField("CTD (clock track damage)", tblbezrep, RepDS)
            exportdaten = exportdaten & expfilesep & expquote & strau.Trim & expquote
            strau = RepGetField("SFP (solid fixed pattern)", tblbezrep, RepDS)
            exportdaten = exportdaten & expfilesep & expquote & strau.Trim & expquote
            strau = RepGetField("OCTASA (overall clock track and solid area)", tblbezrep, RepDS)
            exportdaten = exportdaten & expfilesep & expquote & strau.Trim & expquote
            strau = RepGetField("AG (average grade)", tblbezrep, RepDS)
            exportdaten = exportdaten & expfilesep & expquote & strau.Trim & expquote
            strau = RepGetField("TR (transition ratio)", tblbezrep, RepDS)
            exportdaten = exportdaten & expfilesep & expquote & strau.Trim & expquote
            strau = RepGetField("L1 Angle", tblbezrep, RepDS)
            exportdaten = exportdaten & expfilesep & expquote & strau.Trim & expquote

            ' rs(2) is LclTime. Its string form must contain a space: the first token becomes the
            ' date and the rest the time, with its AM/PM designator where the current culture has
            ' one, both in the format of the current culture.
            arrstr = rs(2).ToString.Split(" ")
            Dim strdate As String
            Dim strtime As String
            strdate = arrstr(0)
            strtime = String.Join(" ", arrstr, 1, arrstr.Length - 1)
            strleft = ""
            strmiddle = ""
            ' Line and deco columns come from the settings for the current line "1" to "8". Any
            ' other value leaves both columns empty.
            Select Case AktLinie
                Case "1"
                    strleft = CSVLine1
                    strmiddle = CSVDeco1
                Case "2"
                    strleft = CSVLine2
                    strmiddle = CSVDeco2
                Case "3"
                    strleft = CSVLine3
                    strmiddle = CSVDeco3
                Case "4"
                    strleft = CSVLine4
                    strmiddle = CSVDeco4
                Case "5"
                    strleft = CSVLine5
                    strmiddle = CSVDeco5
                Case "6"
                    strleft = CSVLine6
                    strmiddle = CSVDeco6
                Case "7"
                    strleft = CSVLine7
                    strmiddle = CSVDeco7
                Case "8"
                    strleft = CSVLine8
                    strmiddle = CSVDeco8
                Case Else
            End Select
            ' This prepend must come after all parameter columns have been built, since strleft
            ' and strmiddle are reused above. The five front columns match the first five header
            ' names.
            exportdaten = expquote & strleft & expquote & expfilesep & expquote & strmiddle & expquote & expfilesep & expquote & PrgLithoNr & expquote & expfilesep & expquote & strdate & expquote & expfilesep & expquote & strtime & expquote & expfilesep & exportdaten
            exportfelder = GetRepFelder(expfilesep)
            strleft = feldsymbology.Replace(" ", "_")
            If strleft = "" Then strleft = "unknown" & rnr.ToString.Trim
            ' CInt narrows the Long ID and throws OverflowException above Integer.MaxValue. erg is
            ' overwritten on each pass, so only the last export's result is returned.
            erg = exportcsv(feldsymbology, CInt(rnr), exportfelder, exportdaten)
        Next

        exportreport = erg
    End Function
    ''' <summary>
    ''' Replaces the contents of table tblname in ds with the rows from query, using a connection
    ''' opened and closed within the call. The table must already exist, because it is removed
    ''' before the fill.
    ''' </summary>
    Public Sub RepUpdate(query As String, tblname As String, ByRef ds As DataSet)
        Dim conn As New OleDb.OleDbConnection(MDBConnString)
        conn.Open()
        ds.Tables.Remove(tblname)
        Dim Cmd As New OleDbCommand(query, conn)
        Dim adaptR As New OleDbDataAdapter(Cmd)
        adaptR.Fill(ds, tblname)
        conn.Close()

    End Sub

    ''' <summary>
    ''' Returns column 1 of the last row whose column 0 starts with repfield, compared
    ''' case-insensitively, or "" when no row matches. For example, "Contrast" matches "contrast
    ''' (x)" as well as "Contrast".
    ''' </summary>
    Public Function RepGetField(repfield As String, tblname As String, ByRef ds As DataSet) As Object

        RepGetField = ""
        Dim startbez As String
        Dim strstart As String
        For Each R As DataRow In ds.Tables(tblname).Rows
            startbez = R(0).ToString
            If startbez.Length >= repfield.Length Then
                strstart = startbez.Substring(0, repfield.Length)
                ' The loop never exits early, so a later matching row overwrites an earlier one.
                If strstart.ToLower = repfield.ToLower Then RepGetField = R(1).ToString
            End If
        Next

    End Function
    ''' <summary>
    ''' Splits a two-token value such as "4.0 (A)" into "4.0" and "A". Any other token count,
    ''' including an empty string, gives two empty strings. Neither part is converted.
    ''' </summary>
    Public Sub ansi2(ByVal repdata As String, ByRef str1 As String, ByRef str2 As String)
        str1 = ""
        str2 = ""
        Dim arrstr() As String
        arrstr = repdata.Split(" ")
        If arrstr.GetUpperBound(0) = 1 Then
            str1 = arrstr(0)
            str2 = arrstr(1).Replace("(", "").Replace(")", "")
        End If
    End Sub
    ''' <summary>
    ''' For exactly three tokens, such as "3.5 (B) 85%", this gives "3.5", "2" and "0.85". Any other
    ''' count leaves all three outputs empty.
    ''' </summary>
    Public Sub ansi3(ByVal repdata As String, ByRef str1 As String, ByRef str2 As String, ByRef str3 As String)
        str1 = ""
        str2 = ""
        str3 = ""
        Dim arrstr() As String
        arrstr = repdata.Split(" ")
        If arrstr.GetUpperBound(0) = 2 Then
            ' The first token must convert to a number, or the implicit conversion throws.
            Dim temp As Double = arrstr(0)

            str1 = temp.ToString("#0.0", culture)
            Call ansizen(arrstr(1).Replace("(", "").Replace(")", ""), str2)
            Call ansiprz(arrstr(2), str3)
        End If
    End Sub
    ''' <summary>
    ''' Maps the upper-case letter grades A to F to "1" to "6". Anything else, lower case included,
    ''' gives "". The output is always overwritten.
    ''' </summary>
    Public Sub ansizen(ByVal repdata As String, ByRef str1 As String)
        Select Case repdata
            Case "A"
                str1 = "1"
            Case "B"
                str1 = "2"
            Case "C"
                str1 = "3"
            Case "D"
                str1 = "4"
            Case "E"
                str1 = "5"
            Case "F"
                str1 = "6"
            Case Else
                str1 = ""
        End Select
    End Sub
    ''' <summary>
    ''' Turns a percentage into a two-decimal fraction in the module culture: "85%" gives 0.85,
    ''' written as "0.85" or "0,85". Empty or blank input gives "".
    ''' </summary>
    Public Sub ansiprz(ByVal repdata As String, ByRef str1 As String)
        str1 = ""
        If Not repdata.Trim = "" Then

            str1 = repdata.Replace("%", "")
            ' The string is converted implicitly for the division, so text other than a number
            ' with an optional percent sign throws.
            Dim temp As Double = str1 / 100
            str1 = temp.ToString("#0.00", culture)

        End If
    End Sub
    ''' <summary>
    ''' Reads the first space-separated token as a number of millimetres and writes it with two
    ''' decimals. For example, "0.330mm," gives "0.33". Empty input gives "".
    ''' </summary>
    Public Sub ansimm(ByVal repdata As String, ByRef str1 As String)
        str1 = ""

        Dim arrstr() As String
        arrstr = repdata.Split(" ")

        If arrstr(0).Trim <> "" Then
            Dim cwert As String
            cwert = ""
            ' Characters other than digits, dots and commas are dropped, so "0.330mm," becomes
            ' "0.330". A token with no such character leaves cwert empty, and converting it
            ' throws.
            For i As Integer = 0 To arrstr(0).Length - 1
                If "0123456789.,".Contains(arrstr(0).Substring(i, 1)) = True Then
                    cwert = cwert & arrstr(0).Substring(i, 1)
                End If
            Next

            ' Both separators are rewritten to CultureDecimal so that the implicit conversion
            ' below reads "0,33" and "0.33" alike.
            If CultureDecimal = "." Then cwert = cwert.Replace(",", ".")
            If CultureDecimal = "," Then cwert = cwert.Replace(".", ",")

            ' The parsed value is formatted with the module culture, which can use a different
            ' separator from CultureDecimal.
            Dim temp As Double = cwert
            str1 = temp.ToString("#0.00", culture)
        End If
    End Sub
    ''' <summary>
    ''' Same filtering as ansimm, but the number is read as mils and converted to millimetres: 10
    ''' mils × 0.0254 = 0.254, written as "0.25".
    ''' </summary>
    Public Sub ansimils(ByVal repdata As String, ByRef str1 As String)
        str1 = ""
        Dim arrstr() As String
        arrstr = repdata.Split(" ")

        If arrstr(0).Trim <> "" Then

            Dim cwert As String
            cwert = ""
            For i As Integer = 0 To arrstr(0).Length - 1
                If "0123456789.,".Contains(arrstr(0).Substring(i, 1)) = True Then
                    cwert = cwert & arrstr(0).Substring(i, 1)
                End If
            Next

            If CultureDecimal = "." Then cwert = cwert.Replace(",", ".")
            If CultureDecimal = "," Then cwert = cwert.Replace(".", ",")

            Dim temp As Double = cwert
            ' The factor 0.0254 is the number of millimetres in one mil.
            str1 = (temp * 0.0254).ToString("#0.00", culture)

        End If
    End Sub
    ''' <summary>
    ''' Gives "1" when the value starts with "PASS", "0" when it starts with "FAIL", and ""
    ''' otherwise. The test is case-sensitive, and a value shorter than four characters also gives
    ''' "".
    ''' </summary>
    Public Sub ansipassfail(ByVal repdata As String, ByRef str1 As String)
        str1 = ""
        If repdata.Length >= 4 Then
            If repdata.Substring(0, 4) = "PASS" Then str1 = "1"
            If repdata.Substring(0, 4) = "FAIL" Then str1 = "0"
        End If
    End Sub
End Module
