''' <summary>
''' Holds application-wide settings as public fields shared by the rest of the program, plus helpers
''' for building text and reporting errors. Most fields are strings, including loglvl, which logadd
''' compares against a numeric message level. ErrorKrit and ErrorNormal both show a modal critical
''' message box and log at level 1, so they are written whenever loglvl is 1 or higher. Only
''' ErrorKrit then ends the application.
''' </summary>
Module modmain
    Public Const AppName As String = "LVS Export"
    Public expquote As String = ""
    'Allgemeine Deklarationen
    Public logdatei As String
    ''' <summary>
    ''' Read by logadd as the threshold; messages whose level is above this value are not written.
    ''' </summary>
    Public loglvl As String
    Public exportpfad As String
    Public lfdnr As String
    Public AktLinie As String
    Public CultureDecimal As String
    Public CultureGroup As String
    Public expfilesep As String
    Public expdecimal As String
    Public expfileheader As String
    'DB Deklarationen
    Public dbsize As String
    Public I9500Exe As String
    Public I9500Mdb As String
    Public I9500Name As String
    Public I9500Win As String
    Public I9500X As Integer
    Public I9500Y As Integer
    Public I9500W As Integer
    Public I9500H As Integer
    Public PrgPos As String
    Public PrgPosRand As String
    Public PrgLiDe1 As String
    Public PrgLiDe2 As String
    Public PrgLiDe3 As String
    Public PrgLiDe4 As String
    Public CSVLine1 As String
    Public CSVDeco1 As String
    Public CSVLine2 As String
    Public CSVDeco2 As String
    Public CSVLine3 As String
    Public CSVDeco3 As String
    Public CSVLine4 As String
    Public CSVDeco4 As String
    Public PrgLiDe5 As String
    Public PrgLiDe6 As String
    Public PrgLiDe7 As String
    Public PrgLiDe8 As String
    Public CSVLine5 As String
    Public CSVDeco5 As String
    Public CSVLine6 As String
    Public CSVDeco6 As String
    Public CSVLine7 As String
    Public CSVDeco7 As String
    Public CSVLine8 As String
    Public CSVDeco8 As String
    Public PrgLitho As String
    Public PrgLithoNr As String
    Public PrgLine As String
    Public PrgDeco As String
    Public PrgStat1_1 As String
    Public PrgStat1_2 As String
    Public PrgStat2_1 As String
    Public PrgX As String
    Public PrgY As String
    Public PrgW As String
    Public PrgH As String

    Public MDBConnString As String

    ''' <summary>
    ''' Returns svar with sadd and a CRLF appended. svar itself changes only when sclear is True,
    ''' which empties it through ByRef first, so sAddCr(s, "x", True) returns "x" plus CRLF and
    ''' leaves s empty.
    ''' </summary>
    Public Function sAddCr(ByRef svar As String, Optional ByVal sadd As String = "", Optional sclear As Boolean = False) As String
        If sclear = True Then
            svar = ""
        End If

        sAddCr = svar + sadd + vbCrLf
    End Function

    Sub ErrorKrit(ErrMsg As String, Optional ErrTitle As String = "kritischer Fehler")
        Dim msgbtn As MsgBoxStyle

        msgbtn = MsgBoxStyle.Critical + MsgBoxStyle.SystemModal + MsgBoxStyle.OkOnly
        MsgBox(ErrMsg, msgbtn, ErrTitle)
        logadd("Kritisch: " + ErrTitle + ", " + ErrMsg, 1)
        ' Runs only after the message box is closed and the entry is logged, so both happen before
        ' the exit.
        Application.Exit()
    End Sub
    Sub ErrorNormal(ErrMsg As String, Optional ErrTitle As String = "kritischer Fehler")
        Dim msgbtn As MsgBoxStyle

        msgbtn = MsgBoxStyle.Critical + MsgBoxStyle.SystemModal + MsgBoxStyle.OkOnly
        MsgBox(ErrMsg, msgbtn, ErrTitle)
        logadd("Fehler: " + ErrTitle + ", " + ErrMsg, 1)
    End Sub
End Module
