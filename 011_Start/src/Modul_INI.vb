' Keeps no cache: each read reopens the file and each Write reads, edits and rewrites the whole
' file. So two instances on the same path see each other's writes at once. ReadSingle, ReadLong,
' ReadInteger and ReadBoolean all go through ReadString, and Write uses the same Schluessel_Finden
' lookup, so reads and writes meet the same line when a key appears twice. Schluessel_Finden finds
' the section with Abschnitt_Finden and scans only up to the next bracket line.
Imports System.IO
Imports System.Text

Namespace Start
''' <summary>
''' Reads and writes one INI file ([Section] lines, then Key=Value lines). A missing file, section or key gives the
''' default; Write creates the file, section and key as needed and rewrites the file at once. Keys and sections are
''' compared without regard to case, as the Windows INI functions do.
''' </summary>
Public Class Modul_INI

    ''' <summary>
    ''' The only state is the path. An empty path makes Zeilen_Lesen return no lines, so every read
    ''' gives its default.
    ''' </summary>
    Private ReadOnly Datei As String

    Public Sub New(ByVal Dateiname As String)
        Datei = Dateiname
    End Sub

    Public Function ReadString(ByVal Section As String, ByVal Key As String, Optional ByVal Standard As String = "") As String
        Dim Zeilen As List(Of String) = Zeilen_Lesen()
        Dim Index As Integer = Schluessel_Finden(Zeilen, Section, Key)
        If Index < 0 Then Return Standard
        ' Takes everything after the first '=' and trims it, so "Pfad = a=b " gives "a=b"; text
        ' after a ';' is not stripped.
        Return Zeilen(Index).Substring(Zeilen(Index).IndexOf("="c) + 1).Trim()
    End Function

    Public Function ReadSingle(ByVal Section As String, ByVal Key As String, ByVal Standard As Single) As Single
        Dim Text As String = ReadString(Section, Key, "")
        Dim Wert As Single
        ' The comma is turned into a dot before the invariant parse, so "1,5" and "1.5" both give
        ' 1.5. A grouped "1.234,5" becomes "1.234.5", fails and gives Standard.
        If Single.TryParse(Text.Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Wert) Then Return Wert
        Return Standard
    End Function

    Public Function ReadLong(ByVal Section As String, ByVal Key As String, ByVal Standard As Long) As Long
        Dim Wert As Long
        ' Parses with the current culture; an empty or non-numeric entry gives Standard.
        If Long.TryParse(ReadString(Section, Key, ""), Wert) Then Return Wert
        Return Standard
    End Function

    Public Function ReadInteger(ByVal Section As String, ByVal Key As String, ByVal Standard As Integer) As Integer
        Dim Wert As Integer
        If Integer.TryParse(ReadString(Section, Key, ""), Wert) Then Return Wert
        Return Standard
    End Function

    Public Function ReadBoolean(ByVal Section As String, ByVal Key As String, ByVal Standard As Boolean) As Boolean
        Dim Text As String = ReadString(Section, Key, "")
        ' Matching ignores case and accepts "-1", the VB value of True. Anything else, the empty
        ' text included, gives Standard.
        Select Case Text.ToLowerInvariant()
            Case "true", "1", "-1", "wahr"
                Return True
            Case "false", "0", "falsch"
                Return False
        End Select
        Return Standard
    End Function

    Public Sub Write(ByVal Section As String, ByVal Key As String, ByVal Value As Object)
        Dim Zeilen As List(Of String) = Zeilen_Lesen()
        ' Converts with the current culture, so under a German culture a Single 1.5 is written as
        ' "1,5"; ReadSingle reads it back through its comma swap. Nothing becomes an empty value.
        Dim Text As String = Convert.ToString(Value, Globalization.CultureInfo.CurrentCulture)
        Dim Index As Integer = Schluessel_Finden(Zeilen, Section, Key)
        If Index >= 0 Then
            ' Replaces the whole line, so spacing and key casing follow the caller: "key = 1"
            ' becomes "Key=2".
            Zeilen(Index) = Key & "=" & Text
        Else
            Dim Abschnitt As Integer = Abschnitt_Finden(Zeilen, Section)
            If Abschnitt < 0 Then
                ' A missing section is appended at the end of the file, with no blank line before
                ' it.
                Zeilen.Add("[" & Section & "]")
                Zeilen.Add(Key & "=" & Text)
            Else
                ' After the last key line of the section, so blank lines before the next section stay.
                Dim Ende As Integer = Abschnitt + 1
                While Ende < Zeilen.Count AndAlso Not Zeilen(Ende).TrimStart().StartsWith("[")
                    Ende += 1
                End While
                ' Example: header at 3, keys at 4 and 5, a blank at 6 and "[B]" at 7. The first
                ' loop stops at 7, this one steps back to 6, and the insert at 6 keeps the blank
                ' line above [B].
                While Ende > Abschnitt + 1 AndAlso Zeilen(Ende - 1).Trim() = ""
                    Ende -= 1
                End While
                Zeilen.Insert(Ende, Key & "=" & Text)
            End If
        End If
        Dim Ordner As String = Path.GetDirectoryName(Datei)
        If Ordner <> "" AndAlso Not Directory.Exists(Ordner) Then Directory.CreateDirectory(Ordner)
        ' Uses the same encoding as Zeilen_Lesen, so umlauts written here read back unchanged on
        ' the same machine.
        File.WriteAllLines(Datei, Zeilen.ToArray(), Encoding.Default)
    End Sub

    Private Function Zeilen_Lesen() As List(Of String)
        If Datei = "" OrElse Not File.Exists(Datei) Then Return New List(Of String)
        Return New List(Of String)(File.ReadAllLines(Datei, Encoding.Default))
    End Function

    Private Shared Function Abschnitt_Finden(ByVal Zeilen As List(Of String), ByVal Section As String) As Integer
        For I As Integer = 0 To Zeilen.Count - 1
            ' Trimming allows indented headers, but "[ Daten ]" with inner spaces does not match.
            ' When a section is repeated, the first one wins.
            If String.Equals(Zeilen(I).Trim(), "[" & Section & "]", StringComparison.OrdinalIgnoreCase) Then Return I
        Next
        Return -1
    End Function

    Private Shared Function Schluessel_Finden(ByVal Zeilen As List(Of String), ByVal Section As String, ByVal Key As String) As Integer
        Dim Abschnitt As Integer = Abschnitt_Finden(Zeilen, Section)
        If Abschnitt < 0 Then Return -1
        For I As Integer = Abschnitt + 1 To Zeilen.Count - 1
            Dim Zeile As String = Zeilen(I).Trim()
            ' The scan stops at the next header, so a key in a later copy of the section is never
            ' found.
            If Zeile.StartsWith("[") Then Exit For
            Dim Gleich As Integer = Zeile.IndexOf("="c)
            ' Gleich > 0 skips lines without '=' and lines that start with '='.
            If Gleich > 0 AndAlso String.Equals(Zeile.Substring(0, Gleich).Trim(), Key, StringComparison.OrdinalIgnoreCase) Then Return I
        Next
        Return -1
    End Function

End Class
End Namespace
