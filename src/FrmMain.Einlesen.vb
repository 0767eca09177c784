' Partial FrmMain code that reads three kinds of text input into caller-supplied lists, with one
' further method to remove a temporary export file. Each loader returns silently with no message
' when its file is missing, reads the whole file at once and walks it line by line. Any exception
' inside the loop ends parsing: its message is appended to fliste, and entries already added stay
' in the output list. Schltab_Load and Schltab_Kill build the same temporary path under My
' Documents, so Schltab_Kill belongs after the key table has been read.
Option Strict Off
Option Explicit On

Imports System.IO
Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Parses keyword/value tokens into TStrecke records, each holding a list of TStand entries,
    ''' and collects parse problems in fliste.
    ''' </summary>
    Public Sub Strecken_Load(ByRef fliste As List(Of String), datei As String, ByRef dliste As List(Of TStrecke))
        Dim dz As New TStrecke
        If System.IO.File.Exists(datei) = False Then Return

        ' Input is decoded as Windows code page 1252, not the system default.
        Dim myencoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252)
        Dim lines() As String = System.IO.File.ReadAllLines(datei, myencoding)
        Dim zeile As Integer = 0

        Dim zs As New TStand
        Dim sp As Char() = {" "c, ","c}
        Dim tz() As String
        ' Starts at -1 so the first STPKT of a record gets index 0; it is reset for each new
        ' record.
        Dim nrs As Integer = -1
        Dim j As Integer
        ' Becomes True once a VERSION token has opened a record, so the next VERSION knows there
        ' is one to close.
        Dim wieder As Boolean = False

        dz.stand = New List(Of TStand)

        Try
            For zeile = 0 To lines.Count - 1
                ' The Trim length test guarantees a non-empty line before Substring(0, 1) runs, so
                ' blank or space-only lines cannot throw here.
                If lines(zeile).Trim.Length = 0 Then Continue For
                If lines(zeile).Substring(0, 1) = "*" Then Continue For
                ' Splits on both spaces and commas with empty entries dropped, so "VERSION, 3"
                ' gives the two tokens VERSION and 3.
                tz = lines(zeile).Split(sp, StringSplitOptions.RemoveEmptyEntries)
                For j = 0 To tz.Length - 1
                    ' Every VERSION after the first closes the current record into dliste and
                    ' starts an empty one.
                    If tz(j).ToUpper = "VERSION" Then
                        If wieder = True Then
                            dliste.Add(dz)
                            Dim z As New TStrecke
                            dz.benutzt = False
                            z.stand = New List(Of TStand)
                            nrs = -1
                            dz = z
                        End If
                        wieder = True
                    End If
                    ' Runs after the record switch above, so the version number lands in the new
                    ' record. A keyword that ends its line has no tz(j + 1) and throws, which ends
                    ' the whole parse.
                    If tz(j).ToUpper = "VERSION" Then dz.version = CInt(tz(j + 1))
                    If tz(j).ToUpper = "STRECKE" Then dz.strecke = CInt(tz(j + 1))
                    If tz(j).ToUpper = "ANZ_AUFST" Then dz.staende = CInt(tz(j + 1))
                    If tz(j).ToUpper = "UMSETZUNG" Then dz.umsetzung = tz(j + 1)
                    If tz(j).ToUpper = "P_ANF" Then dz.apkz = tz(j + 1)
                    If tz(j).ToUpper = "P_END" Then dz.epkz = tz(j + 1)
                    If tz(j).ToUpper = "ARB_NR" Then dz.arbeit = tz(j + 1)
                    If tz(j).ToUpper = "DATUM" Then
                        dz.datumstr = tz(j + 1)
                        ' The value must be eight characters, day, month and four-digit year,
                        ' which are rejoined with dots. CDate parses the result by the current
                        ' culture.
                        dz.datum = CDate(dz.datumstr.Substring(0, 2) + "." + dz.datumstr.Substring(2, 2) + "." + dz.datumstr.Substring(4, 4))
                        ' Weekday counts from Sunday = 1 by default, matching the Select below.
                        Dim wc As Integer = Weekday(dz.datum)
                        ' Week number with weeks starting Monday and week 1 being the first with
                        ' at least four days in the new year.
                        dz.woche = DatePart(DateInterval.WeekOfYear, dz.datum, FirstDayOfWeek.Monday, FirstWeekOfYear.FirstFourDays)
                        Select Case wc
                            Case 1
                                dz.tag = "SO"
                            Case 2
                                dz.tag = "MO"
                            Case 3
                                dz.tag = "DI"
                            Case 4
                                dz.tag = "MI"
                            Case 5
                                dz.tag = "DO"
                            Case 6
                                dz.tag = "FR"
                            Case 7
                                dz.tag = "SA"
                            Case Else
                                dz.tag = "  "
                        End Select
                    End If
                    If tz(j).ToUpper = "ZEIT(B)" Then dz.zeit = tz(j + 1)
                    If tz(j).ToUpper = "LINIE(S)" Then dz.linie = tz(j + 1) ' String
                    If tz(j).ToUpper = "INSTR" Then dz.instrument = CInt(tz(j + 1))
                    If tz(j).ToUpper = "LA_STAND" Then dz.la_stand = CInt(tz(j + 1))
                    If tz(j).ToUpper = "LA_TEIL" Then dz.la_teilung = CInt(tz(j + 1))
                    If tz(j).ToUpper = "LA_UNTER" Then dz.la_unter = CInt(tz(j + 1))
                    If tz(j).ToUpper = "LATTEN" Then dz.la_paar = CInt(tz(j + 1))
                    If tz(j).ToUpper = "BEOB" Then dz.beobachter = CInt(tz(j + 1))
                    If tz(j).ToUpper = "GENAU" Then dz.genauigkeit = CInt(tz(j + 1))
                    If tz(j).ToUpper = "ABLFOLGE" Then dz.ablesefolge = CInt(tz(j + 1))
                    If tz(j).ToUpper = "H/R/ABBR" Then dz.richtung = CInt(tz(j + 1))
                    If tz(j).ToUpper = "ART_MSG" Then dz.messart = CInt(tz(j + 1))
                    If tz(j).ToUpper = "LU_TEMP" Then dz.lu_temperatur = CInt(tz(j + 1))
                    If tz(j).ToUpper = "LU_FEUCHT" Then dz.lu_feuchte = CInt(tz(j + 1))
                    If tz(j).ToUpper = "BEDECK" Then dz.bedeckung = CInt(tz(j + 1))
                    If tz(j).ToUpper = "WIND" Then dz.wind = CInt(tz(j + 1))
                    If tz(j).ToUpper = "BODEN" Then dz.boden = CInt(tz(j + 1))
                    If tz(j).ToUpper = "VERKEHR" Then dz.verkehr = CInt(tz(j + 1))
                    If tz(j).ToUpper = "BESOND" Then dz.sonder = CInt(tz(j + 1))
                    ' Each STPKT opens a new stand entry; the ZW, R1, V1, R2 and V2 values that
                    ' follow go into the most recent one.
                    If tz(j).ToUpper = "STPKT" Then
                        Dim ts As New TStand
                        nrs += 1
                        ts.nr = nrs
                        dz.stand.Add(ts)
                    End If
                    If tz(j).ToUpper = "ZW" Then ' Zielweite
                        ' Reads the entry, changes it and writes it back into the list. A reading
                        ' before any STPKT in a record uses index -1, throws and ends the parse.
                        zs = dz.stand(nrs)
                        zs.zielweite = CInt(tz(j + 1))
                        dz.stand(nrs) = zs
                        ' Each target distance counts twice toward weg, e.g. ZW 30 adds 60.
                        dz.weg += zs.zielweite * 2
                    End If
                    If tz(j).ToUpper = "R1" Then ' R1
                        zs = dz.stand(nrs)
                        zs.r1 = CLng(tz(j + 1))
                        dz.stand(nrs) = zs
                        ' The divisor follows la_teilung: with 1, R1 = 15234 adds 152.34; with 2
                        ' it adds 1523.4. R readings add, V readings subtract.
                        Select Case dz.la_teilung
                            Case 1
                                dz.dh += zs.r1 / 100
                            Case 2
                                dz.dh += zs.r1 / 10
                            Case Else
                                ' The reading stays stored but dh is unchanged, and one message is
                                ' added for each such reading.
                                fliste.Add(dz.apkz + " - " + dz.epkz + ": Lattenteilung ungültig. Headereingabe prüfen!")
                        End Select
                    End If
                    If tz(j).ToUpper = "V1" Then ' V1
                        zs = dz.stand(nrs)
                        zs.v1 = CLng(tz(j + 1))
                        dz.stand(nrs) = zs
                        Select Case dz.la_teilung
                            Case 1
                                dz.dh -= zs.v1 / 100.0
                            Case 2
                                dz.dh -= zs.v1 / 10.0
                            Case Else
                                fliste.Add(dz.apkz + " - " + dz.epkz + ": Lattenteilung ungültig. Headereingabe prüfen!")
                        End Select
                    End If
                    If tz(j).ToUpper = "R2" Then ' R2
                        zs = dz.stand(nrs)
                        zs.r2 = CInt(tz(j + 1))
                        dz.stand(nrs) = zs
                        Select Case dz.la_teilung
                            Case 1
                                dz.dh += zs.r2 / 100.0
                            Case 2
                                dz.dh += zs.r2 / 10.0
                            Case Else
                                fliste.Add(dz.apkz + " - " + dz.epkz + ": Lattenteilung ungültig. Headereingabe prüfen!")
                        End Select
                    End If
                    If tz(j).ToUpper = "V2" Then ' V2
                        zs = dz.stand(nrs)
                        zs.v2 = CInt(tz(j + 1))
                        dz.stand(nrs) = zs
                        Select Case dz.la_teilung
                            Case 1
                                dz.dh -= zs.v2 / 100.0
                            Case 2
                                dz.dh -= zs.v2 / 10.0
                            Case Else
                                fliste.Add(dz.apkz + " - " + dz.epkz + ": Lattenteilung ungültig. Headereingabe prüfen!")
                        End Select
                    End If
                Next
            Next
            ' The record still open at the end is added only if a VERSION was ever seen; a file
            ' without VERSION adds nothing.
            If wieder Then
                dliste.Add(dz)
            End If
        Catch ex As Exception
            ' After an exception the open record is dropped, while records added before it remain
            ' in dliste.
            fliste.Add(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Classifies each line of the file into a TVerlauf entry, keeping the raw line in text and
    ''' splitting data lines into positional fields.
    ''' </summary>
    Public Sub Verlauf_Load(ByRef fliste As List(Of String), datei As String, ByRef vliste As List(Of TVerlauf))
        If System.IO.File.Exists(datei) = False Then Return

        Dim myencoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252)
        Dim lines() As String = System.IO.File.ReadAllLines(datei, myencoding)
        Dim zeile As Integer = 0

        Dim sliste As New List(Of String)

        Try
            For zeile = 0 To lines.Count - 1
                ' Only truly empty lines are skipped; a line of spaces starts with " " and is
                ' stored with art " ".
                If lines(zeile).Length = 0 Then Continue For
                Dim z As New TVerlauf
                ' Called for every line before classification; sliste is reused and read only for
                ' lines that end up as "P".
                Commatext(lines(zeile), ",", sliste)
                z.text = lines(zeile)

                If lines(zeile).Substring(0, 1) = "*" Then
                    z.art = "*"
                    vliste.Add(z)
                    Continue For
                End If
                If lines(zeile).Substring(0, 1) = " " Then
                    z.art = " "
                    vliste.Add(z)
                    Continue For
                End If
                ' A one-character line that is not "*" or " " makes Substring(0, 2) throw, which
                ' stops the parse.
                If lines(zeile).Substring(0, 2) = "#+" Then
                    z.art = "#+"
                    vliste.Add(z)
                    Continue For

                End If
                If lines(zeile).Substring(0, 2) = "#-" Then
                    z.art = "#-"
                    vliste.Add(z)
                    Continue For

                End If

                ' Any other line is a data line whose comma fields fill the members in order;
                ' missing trailing fields leave those members unset.
                z.art = "P"
                If sliste.Count > 0 Then z.pkz = sliste(0)
                If sliste.Count > 1 Then z.kennung = sliste(1)
                If sliste.Count > 2 Then z.hoehe = sliste(2)
                If sliste.Count > 3 Then z.jahr = sliste(3)
                If sliste.Count > 4 Then z.hst = sliste(4)
                If sliste.Count > 5 Then z.linie = sliste(5)
                If sliste.Count > 6 Then z.x = sliste(6)
                If sliste.Count > 7 Then z.y = sliste(7)
                If sliste.Count > 8 Then z.lst = sliste(8)
                If sliste.Count > 9 Then z.name = sliste(9)
                ' datum1 falls back to "01.01.1900" when absent or not exactly ten characters
                ' long.
                If sliste.Count > 10 Then
                    z.datum1 = sliste(10)
                    If z.datum1.Length <> 10 Then
                        z.datum1 = "01.01.1900"
                    End If
                Else
                    z.datum1 = "01.01.1900"
                End If
                If sliste.Count > 11 Then
                    ' datum2 is taken as given without a length check; only an absent field gets
                    ' "31.12.2100".
                    z.datum2 = sliste(11)
                Else
                    z.datum2 = "31.12.2100"
                    If z.datum2.Length <> 10 Then
                        z.datum2 = "31.12.2100"
                    End If
                End If
                vliste.Add(z)
            Next
        Catch ex As Exception
            ' Entries added before the failing line stay in vliste.
            fliste.Add(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Reads a key table, first exporting it to a temporary text file when the input is an .accdb
    ''' database, and groups the lines into sections.
    ''' </summary>
    Public Sub Schltab_Load(fliste As List(Of String), datei As String, sliste As List(Of TSchltab))
        Try
            If System.IO.File.Exists(datei) = False Then Return

            ' Same temporary path as in Schltab_Kill.
            Dim db2tmp As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\db2tmp.txt"

            ' The extension test ignores case, so ".ACCDB" is a database too.
            If String.Equals(System.IO.Path.GetExtension(datei), ".accdb", StringComparison.OrdinalIgnoreCase) Then
                Dim zeiletext As String = ""
                Dim lstr As New List(Of String)
                Dim CN As New SchluesseldateiLib.ClsNivSchl()

                ' Opens the database through the Microsoft ACE OLEDB 12.0 provider.
                CN.Connect(datei, "Microsoft.ACE.OLEDB.12.0", "")

                ' The export target path db2tmp is passed along and read below as UTF-8, unlike
                ' the 1252 encoding of the other loaders.
                CN.LinivSchluesseldatei(CN.con, zeiletext, -1, lstr, db2tmp)
            Else
                ' A non-database input is read directly from its own path.
                db2tmp = datei
            End If

            Dim myencoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-8")
            Dim lines() As String = System.IO.File.ReadAllLines(db2tmp, myencoding)
            Dim zeile As Integer = 0
            Dim ab As Integer = 0
            For zeile = 0 To lines.Count - 1
                ' An empty line or one shorter than four characters makes Substring throw, ending
                ' the parse.
                If lines(zeile).Substring(0, 1) = "*" Then Continue For
                ' Each " -99" line is a separator that raises the section counter without
                ' producing an entry.
                If lines(zeile).Substring(0, 4) = " -99" Then
                    ab += 1
                    Continue For
                End If
                Dim z As New TSchltab
                z.abschnitt = ab
                ' The first four characters are the index. Lines "   5 A", " -99", "  12 B" give
                ' index 5 in section 0 and index 12 in section 1.
                z.index = CInt(lines(zeile).Substring(0, 4))
                z.text = lines(zeile)
                sliste.Add(z)
            Next
        Catch ex As Exception
            fliste.Add(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the temporary export under My Documents if present; an input file at any other path
    ''' is not touched.
    ''' </summary>
    Public Sub Schltab_Kill()
        Dim db2tmp As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\db2tmp.txt"

        If System.IO.File.Exists(db2tmp) Then
            System.IO.File.Delete(db2tmp)
        End If
    End Sub

End Class
