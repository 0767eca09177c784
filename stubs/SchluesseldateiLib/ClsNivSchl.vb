' Stand-in for the maker's SchluesseldateiLib, whose key database (.accdb through
' Microsoft.ACE.OLEDB.12.0) cannot be opened here. In the database's place it reads a plain table
' file, UTF-8, one record a line: abschnitt;index;text. It writes the key table in the layout
' that Zalvetix reads.
Imports System.IO
Imports System.Text

''' <summary>
''' Exports the key table as a key text file.
''' </summary>
Public Class ClsNivSchl

    ''' <summary>
    ''' The open table: the path that Connect was given.
    ''' </summary>
    Public con As String

    ''' <summary>
    ''' Opens the table file datei. provider and passwort belong to the database engine and are
    ''' not used.
    ''' </summary>
    Public Sub Connect(datei As String, provider As String, passwort As String)
        If Not File.Exists(datei) Then Throw New FileNotFoundException("Schlüsseldatenbank nicht gefunden.", datei)
        con = datei
    End Sub

    ''' <summary>
    ''' Writes every section of the table to ziel (Zalvetix asks with abschnitt -1), UTF-8: index
    ''' right-aligned in columns 0-3, text from column 5, records padded to 80 columns, the sections
    ''' in order, each closed by " -99". The lines go into lstr too; zeiletext gets the last one.
    ''' </summary>
    Public Sub LinivSchluesseldatei(verbindung As String, ByRef zeiletext As String, abschnitt As Integer, lstr As List(Of String), ziel As String)
        Dim saetze = File.ReadAllLines(verbindung, Encoding.UTF8).Where(Function(z) z.Trim.Length > 0).
                         Select(Function(z) z.Split(New Char() {";"c}, 3)).ToList()
        Dim letzter As Integer = saetze.Max(Function(s) CInt(s(0)))

        lstr.Clear()
        For a As Integer = 0 To letzter
            Dim nr As Integer = a
            For Each s In saetze.Where(Function(x) CInt(x(0)) = nr)
                lstr.Add((CInt(s(1)).ToString.PadLeft(4) & " " & s(2)).PadRight(80))
            Next
            lstr.Add(" -99")
        Next
        File.WriteAllLines(ziel, lstr, Encoding.UTF8)
        zeiletext = lstr.Last
    End Sub

End Class
