Imports System.IO
Imports System.Text

''' <summary>
''' Liest und schreibt Werte einer INI-Datei ([Abschnitt], Schlüssel=Wert) im ANSI-Zeichensatz
''' (Windows-1252), wie das KPPPT-Frontend KPPPT.ini liest.
''' </summary>
Public Class INIDatei
    Private ReadOnly Dateipfad As String
    Private ReadOnly Zeichensatz As Encoding = Encoding.GetEncoding(1252)

    Public Sub New(ByVal pDateipfad As String)
        Dateipfad = pDateipfad
    End Sub

    ''' <summary>Setzt Schlüssel=Wert im Abschnitt; Abschnitt und Schlüssel werden angelegt, wenn sie fehlen.</summary>
    Public Sub WertSchreiben(ByVal pAbschnitt As String, ByVal pSchluessel As String, ByVal pWert As String)
        Dim Zeilen As New List(Of String)
        If File.Exists(Dateipfad) Then Zeilen.AddRange(File.ReadAllLines(Dateipfad, Zeichensatz))

        ' Stays -1 until the section header is found. After that it is the index just after the
        ' section's last non-empty line, where a new key is inserted, so blank lines before the
        ' next header stay below the new key.
        Dim Abschnittsende As Integer = -1
        Dim i As Integer = 0
        Do While i < Zeilen.Count
            If Abschnittsende = -1 AndAlso IstAbschnitt(Zeilen(i), pAbschnitt) Then
                Abschnittsende = i + 1
            ElseIf Abschnittsende <> -1 Then
                ' The next header ends the search, so only the first section with this name is
                ' ever changed.
                If Zeilen(i).Trim.StartsWith("[") Then Exit Do
                ' Keys are compared trimmed and case-insensitive, and the line is rewritten with
                ' pSchluessel as given: ' versionfuerupdate = 6.05' becomes
                ' 'VersionFuerUpdate=6.06'.
                If SchluesselVon(Zeilen(i)) = LCase(pSchluessel) Then
                    Zeilen(i) = pSchluessel & "=" & pWert
                    File.WriteAllLines(Dateipfad, Zeilen, Zeichensatz)
                    Exit Sub
                End If
                If Zeilen(i).Trim <> "" Then Abschnittsende = i + 1
            End If
            i = i + 1
        Loop

        ' If the section is missing, its header and the key are appended at the end, so a missing
        ' file becomes a two-line file.
        If Abschnittsende = -1 Then
            Zeilen.Add("[" & pAbschnitt & "]")
            Abschnittsende = Zeilen.Count
        End If
        Zeilen.Insert(Abschnittsende, pSchluessel & "=" & pWert)
        File.WriteAllLines(Dateipfad, Zeilen, Zeichensatz)
    End Sub

    ''' <summary>Gibt den Wert des Schlüssels zurück, höchstens pGroesse - 1 Zeichen, oder pStandard, wenn er fehlt.</summary>
    Public Function WertLesen(ByVal pAbschnitt As String, ByVal pSchluessel As String, ByVal pStandard As String, ByVal pGroesse As Integer) As String
        WertLesen = pStandard
        If File.Exists(Dateipfad) Then
            Dim ImAbschnitt As Boolean = False
            For Each Zeile As String In File.ReadAllLines(Dateipfad, Zeichensatz)
                If Zeile.Trim.StartsWith("[") Then
                    ' Unlike WertSchreiben, a repeated header of the same section switches reading
                    ' on again.
                    ImAbschnitt = IstAbschnitt(Zeile, pAbschnitt)
                ElseIf ImAbschnitt AndAlso SchluesselVon(Zeile) = LCase(pSchluessel) Then
                    ' The value is everything after the first '=', trimmed: the line 'a = b=c'
                    ' gives 'b=c'.
                    WertLesen = Mid(Zeile, InStr(Zeile, "=") + 1).Trim
                    Exit For
                End If
            Next
        End If
        ' Cuts the result to pGroesse - 1 characters, like a buffer with a terminator, and this
        ' applies to pStandard too. For example, pGroesse 5 turns 'abcdef' into 'abcd'; a pGroesse
        ' below 1 makes Left throw.
        If Len(WertLesen) > pGroesse - 1 Then WertLesen = Left(WertLesen, pGroesse - 1)
    End Function

    ''' <summary>Nimmt die Zeichen "#######" ab, die IniDateiSchreiben an das verschlüsselte Passwort hängt.</summary>
    Public Function GetRealPW(ByVal pWert As String) As String
        ' Only an exact run of seven '#' at the end is removed: 'abc#######' gives 'abc'.
        If pWert.EndsWith("#######") Then Return Left(pWert, Len(pWert) - 7)
        Return pWert
    End Function

    Private Function IstAbschnitt(ByVal pZeile As String, ByVal pAbschnitt As String) As Boolean
        Return LCase(pZeile.Trim) = "[" & LCase(pAbschnitt) & "]"
    End Function

    Private Function SchluesselVon(ByVal pZeile As String) As String
        If InStr(pZeile, "=") = 0 Then Return Nothing
        Return LCase(Left(pZeile, InStr(pZeile, "=") - 1).Trim)
    End Function
End Class
