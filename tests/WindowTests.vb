''' <summary>The verifier stand-in is started and its window kept at I9500X/Y/W/H, in front.</summary>
Public Class WindowTests

    ''' <summary>
    ''' Runs a program and returns everything it wrote to standard output.
    ''' </summary>
    Private Shared Function Output(file As String, args As String) As String
        Dim info As New ProcessStartInfo(file, args) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(info)
            Return p.StandardOutput.ReadToEnd()
        End Using
    End Function

    <Fact>
    Public Sub VerifierIsStartedAndItsWindowPlaced()
        ' The verifier is found by the process name in I9500Name and placed at the I9500X/Y/W/H
        ' geometry given here.
        Dim st As New Station("I9500Exe=" & Path.Combine(Station.Root, "stubs", "9500I"), "I9500Name=xmessage",
                              "I9500X=300", "I9500Y=200", "I9500W=500", "I9500H=300")
        Try
            st.Run(Sub()
                       ' The first tick, run by Shown, started the verifier.
                       Station.Pump(1000)
                       Assert.Single(Process.GetProcessesByName("xmessage"))
                       ' Faster ticks must not start a second verifier while one is running.
                       st.Form.Timer1.Interval = 200
                       Station.Pump(1000)
                       Assert.Single(Process.GetProcessesByName("xmessage"))
                       ' xwininfo reports the placed window's position and size.
                       Dim info As String = Output("xwininfo", "-name ""DBLTEGRA Verifier (stand-in)""")
                       Assert.Contains("Absolute upper-left X:  300", info)
                       Assert.Contains("Absolute upper-left Y:  200", info)
                       Assert.Contains("Width: 500", info)
                       Assert.Contains("Height: 300", info)
                       ' The focused window's name shows the verifier was brought to the front.
                       Assert.StartsWith("DBLTEGRA", Output("xdotool", "getwindowfocus getwindowname"))
                   End Sub)
        Finally
            ' Leftover verifier processes are killed even when an assertion fails, so later tests
            ' start without one.
            For Each p As Process In Process.GetProcessesByName("xmessage")
                p.Kill()
            Next
        End Try
    End Sub
End Class
