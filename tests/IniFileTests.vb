''' <summary>The rules of App.ini that every setting rests on.</summary>
Public Class IniFileTests

    <Fact>
    Public Sub ReadsAndWritesAsTheWindowsProfileCallsDo()
        ' A fresh temp name, so the first read meets a missing file and returns the default.
        Dim file As String = Path.Combine(Path.GetTempPath(), "lvs" & Guid.NewGuid().ToString("N") & ".ini")
        Dim ini As New IniFile(file)
        Assert.Equal("d", ini.GetString("LVS Export", "AktLinie", "d"))
        ini.WriteString("LVS Export", "AktLinie", "3")
        IO.File.AppendAllLines(file, {"; AktLinie=9", "[Other]", "AktLinie=7", "Key=1"})
        Assert.Equal("3", ini.GetString("lvs export", "aktlinie", "d"))
        Assert.Equal("d", ini.GetString("None", "AktLinie", "d"))
        ini.WriteString("LVS Export", "lfdnr", "12")
        ini.WriteString("Other", "AktLinie", "8")
        ' lfdnr lands after the comment line, since WriteString inserts after the section's last
        ' non-blank line; AktLinie in [Other] is replaced in place.
        Assert.Equal({"[LVS Export]", "AktLinie=3", "; AktLinie=9", "lfdnr=12", "[Other]", "AktLinie=8", "Key=1"}, IO.File.ReadAllLines(file))
    End Sub
End Class
