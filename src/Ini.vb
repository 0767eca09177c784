Imports System.IO

''' <summary>
''' Reads and writes keys of INI files. An empty file name stands for the program's own
''' Zalvetix.ini in the user's application-data folder.
''' </summary>
Module Ini

    Private Function Inidatei(datei As String) As String
        If datei <> "" Then Return datei
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Zalvetix", "Zalvetix.ini")
    End Function

    ''' <summary>
    ''' Returns the position of "=" when zeile holds schluessel, otherwise -1.
    ''' </summary>
    Private Function Schluesselposition(zeile As String, schluessel As String) As Integer
        Dim pos As Integer = zeile.IndexOf("=")
        If pos > 0 AndAlso String.Equals(zeile.Substring(0, pos).Trim, schluessel, StringComparison.OrdinalIgnoreCase) Then Return pos
        Return -1
    End Function

    Private Function IstAbschnitt(zeile As String, abschnitt As String) As Boolean
        Return String.Equals(zeile.Trim.Trim("["c, "]"c), abschnitt, StringComparison.OrdinalIgnoreCase)
    End Function

    Public Function Read(abschnitt As String, schluessel As String, vorgabe As String, datei As String) As String
        datei = Inidatei(datei)
        If Not File.Exists(datei) Then Return vorgabe

        Dim drin As Boolean = False
        For Each zeile As String In File.ReadAllLines(datei)
            If zeile.Trim.StartsWith("[") Then
                drin = IstAbschnitt(zeile, abschnitt)
            ElseIf drin AndAlso Schluesselposition(zeile, schluessel) > 0 Then
                Return zeile.Substring(Schluesselposition(zeile, schluessel) + 1).Trim
            End If
        Next
        Return vorgabe
    End Function

    ''' <summary>
    ''' Sets the key, creating the file, section and key as needed; other lines stay as they are.
    ''' </summary>
    Public Sub Write(abschnitt As String, schluessel As String, wert As String, datei As String)
        datei = Inidatei(datei)
        Dim zeilen As New List(Of String)
        If File.Exists(datei) Then
            zeilen.AddRange(File.ReadAllLines(datei))
        Else
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(datei)))
        End If

        ' ende: the line after the last entry of the section, -1 while the section is not found
        Dim ende As Integer = -1
        For i As Integer = 0 To zeilen.Count - 1
            If zeilen(i).Trim.StartsWith("[") Then
                If ende >= 0 Then Exit For
                If IstAbschnitt(zeilen(i), abschnitt) Then ende = i + 1
            ElseIf ende >= 0 AndAlso Schluesselposition(zeilen(i), schluessel) > 0 Then
                zeilen(i) = schluessel & "=" & wert
                File.WriteAllLines(datei, zeilen)
                Return
            ElseIf ende >= 0 AndAlso zeilen(i).Trim.Length > 0 Then
                ende = i + 1
            End If
        Next

        If ende < 0 Then
            zeilen.Add("[" & abschnitt & "]")
            ende = zeilen.Count
        End If
        zeilen.Insert(ende, schluessel & "=" & wert)
        File.WriteAllLines(datei, zeilen)
    End Sub

End Module
