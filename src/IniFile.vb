''' <summary>
''' Reads and writes key=value lines under [section] headers of an INI file, as the Windows
''' profile calls do: names compare without regard to case, lines starting with ";" are comments.
''' </summary>
Public Class IniFile
    Private ReadOnly FileName As String

    Public Sub New(ByVal IniPath As String)
        FileName = IniPath
    End Sub

    ''' <summary>
    ''' Returns the value of the key in the section, or the default where the file, the section or
    ''' the key is absent.
    ''' </summary>
    Public Function GetString(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As String) As String
        Dim lines As List(Of String) = ReadLines()
        Dim n As Integer = FindKey(lines, Section, Key)
        If n < 0 Then Return DefaultValue
        Return lines(n).Substring(lines(n).IndexOf("="c) + 1).Trim
    End Function

    ''' <summary>
    ''' Changes the key in place, or adds it at the end of its section; a missing section is added
    ''' at the end of the file, and a missing file is created.
    ''' </summary>
    Public Sub WriteString(ByVal Section As String, ByVal Key As String, ByVal Value As String)
        Dim lines As List(Of String) = ReadLines()
        Dim n As Integer = FindKey(lines, Section, Key)
        If n >= 0 Then
            lines(n) = Key & "=" & Value
        Else
            Dim s As Integer = FindSection(lines, Section)
            If s < 0 Then
                lines.Add("[" & Section & "]")
                lines.Add(Key & "=" & Value)
            Else
                ' The new key goes after the last line of the section that is not blank.
                Dim last As Integer = s
                For i As Integer = s + 1 To lines.Count - 1
                    If lines(i).Trim.StartsWith("[") Then Exit For
                    If lines(i).Trim <> "" Then last = i
                Next
                lines.Insert(last + 1, Key & "=" & Value)
            End If
        End If
        IO.File.WriteAllLines(FileName, lines)
    End Sub

    Private Function ReadLines() As List(Of String)
        If Not IO.File.Exists(FileName) Then Return New List(Of String)
        Return New List(Of String)(IO.File.ReadAllLines(FileName))
    End Function

    Private Shared Function FindSection(ByVal lines As List(Of String), ByVal Section As String) As Integer
        For i As Integer = 0 To lines.Count - 1
            If String.Equals(lines(i).Trim, "[" & Section & "]", StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

    Private Shared Function FindKey(ByVal lines As List(Of String), ByVal Section As String, ByVal Key As String) As Integer
        Dim s As Integer = FindSection(lines, Section)
        If s < 0 Then Return -1
        For i As Integer = s + 1 To lines.Count - 1
            Dim line As String = lines(i).Trim
            If line.StartsWith("[") Then Exit For
            If Not line.StartsWith(";") AndAlso line.Contains("=") Then
                If String.Equals(line.Substring(0, line.IndexOf("="c)).Trim, Key, StringComparison.OrdinalIgnoreCase) Then Return i
            End If
        Next
        Return -1
    End Function
End Class
