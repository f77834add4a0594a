''' <summary>
''' Appends a timestamped line to the logdatei file when loglvl is at least the message's level.
''' </summary>
Module modlog

    Sub logadd(txt As String, lvl As Long)
        Dim logtxt As String
        If loglvl >= lvl Then
            ' File Open and Write
            logtxt = Now.ToString("dd.MM.yyyy HH:mm:ss") + ": " + txt
            Using swLogWriter As IO.StreamWriter = IO.File.AppendText(logdatei)
                swLogWriter.WriteLine(logtxt)
            End Using
        End If
    End Sub

End Module
