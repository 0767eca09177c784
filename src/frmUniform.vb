' Converts raw levelling files from Leica and Zeiss instruments into a text day file, with one
' header block and its station lines per section. Each Datei_ reader walks the source line by
' line. It fills a TStrecke through Headerzuordnung for header fields and through Standzuordnung
' for each completed pair of readings, and hands every finished section to StreckeBilden, which
' appends its text to the output list. Problems found while parsing go to a second list as
' messages. CmdStart_Click checks the chosen paths, runs the reader picked by the combo box text
' and writes both lists to disk through SaveListe.
Imports System.IO

Public Class FrmUniform

    ''' <summary>
    ''' One instrument setup of a section. Standzuordnung fills nr, zielweite, r1 and v1, and
    ''' StreckeBilden prints those four fields for each entry.
    ''' </summary>
    Structure TStand
        ''' <summary>
        ''' Standzuordnung sets it to the list count plus one, so numbering starts at 1 in each
        ''' section because the readers clear the list between sections.
        ''' </summary>
        Public nr As Integer            'Standpunktnummer über alle Loops dieser Strecke fortlaufend
        ''' <summary>
        ''' Mean of the two sight distances of the pair, rounded by CInt, so a .5 result goes to the
        ''' even integer: 12 and 13 give 12.5 and store 12.
        ''' </summary>
        Public zielweite As Integer     'mittlere Zielweite
        ''' <summary>
        ''' For reading order 2 or 9, even stands take the first reading of the pair here and odd
        ''' stands the second; order 1 always takes the first.
        ''' </summary>
        Public r1 As Long               'Lattenablesung
        Public v1 As Long               'Visurablesung
        Public r2 As Long
        Public v2 As Long
    End Structure

    ''' <summary>
    ''' Collects one section while a reader walks the source file: Headerzuordnung fills the header
    ''' fields, Standzuordnung appends to stand, and StreckeBilden turns the whole structure into
    ''' text lines.
    ''' </summary>
    Structure TStrecke
        Public version, strecke, staende As Integer         'Versionsnummer, Strecke, Anzahl Stände
        ''' <summary>
        ''' Built in two halves of seven characters each: header 8 sets characters 0 to 6 as four
        ''' characters, a dash, one character and a dash, and header 10 sets characters 7 to 13 as
        ''' five characters, a dash and one character.
        ''' </summary>
        Public apkz As String                               'Anfangspunktkennzeichen
        ''' <summary>
        ''' Same two-half layout as apkz, filled by headers 9 and 11.
        ''' </summary>
        Public epkz As String                               'Endpunktkennzeichen
        Public arbeit As String                             'Arbeitnummer
        ''' <summary>
        ''' Header 2 fills datum, header 12 fills zeit and header 3 fills linie.
        ''' </summary>
        Public datum, zeit, linie As String                 'Datum, Zeit, Linie
        Public instrument As Integer                        'Gerätenummer
        Public la_stand As Integer                          'Lattenstand
        Public la_teilung As Integer                        'Lattenteilung
        Public la_unter As Integer                          'Latten Differenzindex
        Public la_paar As Integer                           'Latten Paarzuordnung
        Public beobachter As Integer                        'Beobachterkennzahl
        Public genauigkeit As Integer                       'Genauigkeitsklasse
        ''' <summary>
        ''' Chooses the branch in Standzuordnung; the readers start it at 0, so until header 6 sets
        ''' it every completed pair is reported as an unknown order and not stored.
        ''' </summary>
        Public ablesefolge As Integer                       'Ablesefolge
        Public richtung As Integer                          'Messungsrichtung H / R / A
        Public messart As Integer                           'Messungsart D / G / O / Z
        Public lu_temperatur As Integer                     'Lufttemperatur
        Public lu_feuchte As Integer                        'Luftfeuchtigkeit
        Public bedeckung As Integer                         'Bedeckungsgrad
        Public wind As Integer                              'Windstärke
        Public boden As Integer                             'Zustand des Bodens
        Public verkehr As Integer                           'Verkehrsbelastung
        Public sonder As Integer                            'Besonderheiten
        ''' <summary>
        ''' A reference type inside a structure, so every copy of a TStrecke, including the ByVal
        ''' copy given to StreckeBilden, shares one list; the readers create it before the first Add
        ''' and clear it only after a section was written.
        ''' </summary>
        Public stand As List(Of TStand)                     'Standliste
    End Structure

    ''' <summary>
    ''' Writes each entry as one line, creating or overwriting the file at datei; any exception is
    ''' shown in a message box instead of being passed on, so CmdStart_Click carries on after a
    ''' failed write.
    ''' </summary>
    Private Sub SaveListe(fliste As List(Of String), datei As String)
        ' --------------------------------------------------------------------------------
        ' Daten der Geräterohdatendatei liegen als Liste vor und werden als Textdatei gespeichert
        Try
            ' This StreamWriter constructor replaces an existing file rather than appending, and
            ' writes UTF-8.
            Dim writer As StreamWriter = New StreamWriter(datei)
            For Each eintrag As String In fliste
                writer.WriteLine(eintrag)
            Next
            writer.Flush()
            writer.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Info - Datenumsetzung")
        End Try
    End Sub


    ''' <summary>
    ''' Appends one section to dliste: nine header lines, a column legend line, the P_Anf/P_End
    ''' line, one StPkt line per stand and a blank line. Numbers formatted with "0000", "000" or
    ''' "00" are zero-padded to that width, for example instrument 17 becomes 0017, while wider
    ''' values print in full.
    ''' </summary>
    Public Shared Sub StreckeBilden(ByRef fliste As List(Of String), ByRef dliste As List(Of String), ByVal strecke As TStrecke)

        ' --------------------------------------------------------------------------------
        ' anlegen des ersten Streckenheaders

        dliste.Add("Version           " & strecke.version)
        ' strecke and staende are set by the calling reader right before this call, as the running
        ' section number and the stand count.
        dliste.Add("Strecke         " & strecke.strecke.ToString("0000") & "   Anz_Aufst       " & strecke.staende.ToString("0000") & "   Umsetzung        " & Versionen.Versionsnummer)
        dliste.Add("Arb_Nr      " & strecke.arbeit & "   Datum       " & strecke.datum & "   Zeit(B)         " & strecke.zeit)
        dliste.Add("Linie(S)      " & strecke.linie & "   Instr           " & strecke.instrument.ToString("0000") & "   Beob            " & strecke.beobachter.ToString("0000"))
        dliste.Add("H/R/Abbr           " & strecke.richtung & "   AblFolge           " & strecke.ablesefolge & "   Genau              " & strecke.genauigkeit)
        dliste.Add("Art_Msg            " & strecke.messart & "   Lu_Feucht          " & strecke.lu_feuchte & "   Latten          " & strecke.la_paar.ToString("0000"))
        dliste.Add("Boden              " & strecke.boden & "   Wind               " & strecke.wind & "   La_Teil            " & strecke.la_teilung)
        dliste.Add("Verkehr            " & strecke.verkehr & "   Lu_Temp           " & strecke.lu_temperatur.ToString("00") & "   La_Stand           " & strecke.la_stand)
        dliste.Add("Besond             " & strecke.sonder & "   Bedeck            " & strecke.bedeckung.ToString("00") & "   La_Unter           " & strecke.la_unter)
        dliste.Add("       TK    A PNr U         TK   A   PNr U")
        dliste.Add("P_Anf " & strecke.apkz & "   P_End " & strecke.epkz)

        ' Only nr, zielweite, r1 and v1 are printed; readings use "000000", so 12345 becomes
        ' 012345.
        For Each _stand As TStand In strecke.stand
            dliste.Add("StPkt " & _stand.nr.ToString("000") & " Zw " & _stand.zielweite.ToString("00") & " R1 " & _stand.r1.ToString("000000") & " V1 " & _stand.v1.ToString("000000"))
        Next

        ' The blank line ends the section; sections follow each other in dliste in the order the
        ' readers finish them.
        dliste.Add("")

    End Sub

    ''' <summary>
    ''' Stores one six-character header field txt under header number nr into strecke, which is
    ''' passed ByRef so the caller's structure changes. Fields are cut at fixed character positions
    ''' and converted with CInt, so a non-digit or a txt shorter than the positions used throws, and
    ''' the exception ends the calling reader through its Catch. Header 0 is accepted and ignored,
    ''' and any number outside 0 to 12 adds a message to fliste instead.
    ''' </summary>
    Public Shared Sub Headerzuordnung(ByRef fliste As List(Of String), ByRef strecke As TStrecke, nr As Integer, txt As String)

        Select Case nr

            Case 0
                '--------------------------------------------------------------------------------

            Case 1
                ' The job number is stored as "20" followed by the six characters.
                strecke.arbeit = "20" & txt

            Case 2
                ' The first four characters, then "20", then characters four and five: txt
                ' "120324" gives "1203" & "20" & "24" = "12032024".
                strecke.datum = txt.Substring(0, 4) & "20" & txt.Substring(4, 2)

            Case 3
                strecke.linie = txt

            Case 4
                ' Header 4 packs three values: characters 0 to 3 go to instrument, character 4 to
                ' sonder and character 5 to la_unter, so "123456" gives 1234, 5 and 6.
                strecke.instrument = CInt(txt.Substring(0, 4))
                strecke.sonder = CInt(txt.Substring(4, 1))
                strecke.la_unter = CInt(txt.Substring(5, 1))

            Case 5
                ' Header 5 holds one digit each for la_stand and la_teilung, then four digits for
                ' la_paar.
                strecke.la_stand = CInt(txt.Substring(0, 1))
                strecke.la_teilung = CInt(txt.Substring(1, 1))
                strecke.la_paar = CInt(txt.Substring(2, 4))

            Case 6
                ' Header 6 sets ablesefolge, which Standzuordnung needs before any pair can be
                ' stored.
                strecke.genauigkeit = CInt(txt.Substring(0, 1))
                strecke.ablesefolge = CInt(txt.Substring(1, 1))
                strecke.beobachter = CInt(txt.Substring(2, 4))

            Case 7
                ' Header 7 holds two digits of temperature, two digits of cover, one digit of wind
                ' and one digit of humidity.
                strecke.lu_temperatur = CInt(txt.Substring(0, 2))
                strecke.bedeckung = CInt(txt.Substring(2, 2))
                strecke.wind = CInt(txt.Substring(4, 1))
                strecke.lu_feuchte = CInt(txt.Substring(5, 1))

            Case 8
                ' Rebuilds the first half and keeps characters 7 to 13 of the current apkz, so
                ' headers 8 and 10 may come in either order: txt "123456" here and "678901" under
                ' header 10 give "1234-5-67890-1". Keeping that part needs apkz to hold at least
                ' 14 characters, which both the readers' start text and any value built here do.
                strecke.apkz = txt.Substring(0, 4) & "-" & txt.Substring(4, 1) & "-" & strecke.apkz.Substring(7, 7)
                ' Character 5 of the same field is the traffic code and is not part of the point
                ' id.
                strecke.verkehr = CInt(txt.Substring(5, 1))

            Case 9
                ' Same split as header 8, applied to the end point; character 5 is the ground
                ' state.
                strecke.epkz = txt.Substring(0, 4) & "-" & txt.Substring(4, 1) & "-" & strecke.epkz.Substring(7, 7)
                strecke.boden = CInt(txt.Substring(5, 1))

            Case 10
                ' Keeps characters 0 to 6 and appends five characters, a dash and one character,
                ' so the result is always 14 characters long.
                strecke.apkz = strecke.apkz.Substring(0, 7) & txt.Substring(0, 5) & "-" & txt.Substring(5, 1)

            Case 11
                strecke.epkz = strecke.epkz.Substring(0, 7) & txt.Substring(0, 5) & "-" & txt.Substring(5, 1)

            Case 12
                ' Header 12 holds a direction digit, a measurement kind digit, and then four
                ' characters of time kept as text.
                strecke.richtung = CInt(txt.Substring(0, 1))
                strecke.messart = CInt(txt.Substring(1, 1))
                strecke.zeit = txt.Substring(2, 4)

            Case Else
                ' Unknown header numbers are only logged, with the current point ids so the
                ' section can be found, and parsing goes on.
                fliste.Add(strecke.apkz & " - " & strecke.epkz & ": Headernummer " & nr & " ungültig. Headereingabe prüfen!")

        End Select

    End Sub

    ''' <summary>
    ''' Turns the two readings in slots 0 and 1 of zw and abl into one TStand and appends it to
    ''' strecke.stand; iStd is the zero-based stand index within the section. The readers call it
    ''' once two readings are held and before a new reading overwrites slot 0, so the arrays hold
    ''' the finished pair at call time.
    ''' </summary>
    Public Shared Sub Standzuordnung(ByRef fliste As List(Of String), ByRef strecke As TStrecke, ByVal iStd As Integer, ByVal iAbl As Integer, ByVal zw() As Double, ByVal abl() As Long)
        ' --------------------------------------------------------------------------------
        ' anlegen eines Standes in der Standliste der Strecke
        Dim stand As New TStand

        ' With no header 6 in the file, ablesefolge is still the readers' start value 0 and every
        ' call lands in Case Else.
        Select Case strecke.ablesefolge
            Case 1
                ' 1. Struktur = Kennlattenstruktur,  eine Lattenablesung - Lattenablesung = Visurablesung - Visurablesung 
                stand.nr = strecke.stand.Count + 1
                stand.zielweite = CInt((zw(0) + zw(1)) / 2)
                stand.r1 = abl(0)
                stand.v1 = abl(1)
                strecke.stand.Add(stand)

            Case 2, 9
                ' 2. Struktur = Nivellementstruktur, zwei Lattenablesenpaare: R1 - V1, V2 - R2
                Select Case (iStd Mod 2)
                    Case 0
                        stand.nr = strecke.stand.Count + 1
                        stand.zielweite = CInt((zw(0) + zw(1)) / 2)
                        stand.r1 = abl(0)
                        stand.v1 = abl(1)
                        strecke.stand.Add(stand)
                    Case 1
                        stand.nr = strecke.stand.Count + 1
                        stand.zielweite = CInt((zw(0) + zw(1)) / 2)
                        stand.r1 = abl(1)
                        stand.v1 = abl(0)
                        strecke.stand.Add(stand)
                End Select

            Case Else

                ' The pair is not stored, but the reader has already raised nrstaende, so the
                ' stand count printed later includes it while the stand list does not.
                fliste.Add(strecke.apkz & " - " & strecke.epkz & ": Ablesefolge ist unbekannt oder wird nicht (mehr) unterstützt!")

        End Select

    End Sub

    ''' <summary>
    ''' Reads a Leica file whose reading lines carry a six-digit reading at columns 41 to 46,
    ''' appending day-file text to dliste and messages to fliste. A line with "83" at columns 16 and
    ''' 17 starts a section, lines starting with "41" carry headers through markers 42 to 49, and
    ''' lines with 331 or 332 at columns 32 to 34 carry readings. Returns 0 after the whole file, or
    ''' -1 after logging the first exception; sections already added to dliste stay there.
    ''' </summary>
    Public Shared Function Datei_Leica(ByRef fliste As List(Of String), ByRef dliste As List(Of String), ByVal qdatei As String) As Integer

        ' --------------------------------------------------------------------------------
        ' Übertragen der Daten aus den Leica Rohdatendateien (NA 3003/DNA03/LS15) in eine Liste

        Dim qtr As StreamReader = New System.IO.StreamReader(qdatei)
        Dim qzeile As String = ""
        ' Starts as 99 spaces, so the first reading line is compared against blanks and never
        ' counts as a repeat.
        Dim zeilevorher As String = Space(99)

        ' Starts at -1, so the first "83" line makes it 0 and writes nothing; each later "83" line
        ' writes the section before it, using the new count as its number.
        Dim nrstrecken As Integer = -1              'Streckenzähler
        ' Raised before each Standzuordnung call, so it is the zero-based index of the stand being
        ' added, and plus one gives the number of stands.
        Dim nrstaende As Integer = -1               'Anzahl Stände
        ' -1 means no reading is held, 0 means one reading in slot 0, and 1 means a full pair in
        ' slots 0 and 1 waiting to be stored.
        Dim nrablesungen As Integer = -1            'Ablesungszähler

        Dim strecke As TStrecke
        Dim headerNr As Integer
        Dim headerTxt As String

        ' The counter is reset to 0 whenever it would reach 2, so readings land in slots 0 and 1.
        Dim zw(3) As Double
        Dim abl(3) As Long

        ' The list must exist before Standzuordnung adds to it; it is reused and cleared per
        ' section instead of being replaced.
        strecke.stand = New List(Of TStand)
        strecke.version = 11
        strecke.ablesefolge = 0
        ' The point ids start as a message text, so a section whose headers 8 to 11 never arrive
        ' prints this text as its ids, and messages logged before those headers show it too; its
        ' length also lets headers 8 to 11 keep their seven-character halves.
        strecke.apkz = "Punktkennzeichen ungültig. Headereingabe prüfen!"
        strecke.epkz = "Punktkennzeichen ungültig. Headereingabe prüfen!"

        Try

            ' ab hier: Sequential Read ---------------------------------------------------------------------------------------------------
            Do
                qzeile = qtr.ReadLine()

                ' At end of file the code after the loop closes the last section.
                If qzeile Is Nothing Then Exit Do

                ' The section marker test reads columns 16 and 17, so only lines of at least 18
                ' characters are examined; shorter lines only update zeilevorher.
                If qzeile.Length > 17 Then

                    ' neue Strecke -------------------------------------------------------------------------
                    If qzeile.Substring(16, 2) = "83" Then

                        ' neuer Datensatz mit Kennung "83" gefunden
                        nrstrecken = nrstrecken + 1
                        ' The first marker only opens a section; from the second on, the section
                        ' collected so far is closed before the new one starts.
                        If nrstrecken > 0 Then

                            ' vorheriger Stand abschließen
                            If nrablesungen > 0 Then
                                ' A full pair still waiting in slots 0 and 1 belongs to the old
                                ' section, so it is stored before the section is written; a lone
                                ' reading in slot 0 is dropped.
                                nrstaende = nrstaende + 1
                                Standzuordnung(fliste, strecke, nrstaende, nrablesungen, zw, abl)
                            End If

                            ' letzte Strecke schließen and add to list
                            strecke.strecke = nrstrecken
                            ' The section number is the count of markers seen so far, so the first
                            ' section is numbered 1; staende is the last stand index plus one.
                            strecke.staende = nrstaende + 1
                            ' StreckeBilden gets a copy of the structure but the same list, so its
                            ' lines must be produced before the list is cleared below.
                            StreckeBilden(fliste, dliste, strecke)

                            'nächste Strecke initialisieren
                            strecke.version = 11
                            strecke.staende = 0
                            ' Header fields are not reset, so the next section starts with the
                            ' previous section's header values until its own headers replace them.
                            strecke.stand.Clear()
                            ' The counters go back to their start values, so the next section's
                            ' stands are indexed from 0 and its first reading lands in slot 0.
                            nrstaende = -1
                            nrablesungen = -1
                        End If

                    End If

                    ' Streckendaten zuordnen ---------------------------------------------------------------
                    If qzeile.Substring(0, 2) = "41" Then


                        ' Blockkennung Leica
                        '   ........................................
                        '   41uu620VbbbbZeitpunkt
                        '   41uu810...A1..6667891101112131415.....
                        '   .........1..v.../../////../../../../..
                        '   ........................................

                        ' Wichtig: 
                        ' der Timecode (z.B. 0620) wird nicht geparst!!!

                        ' ---------------------------
                        Dim pos As Integer = qzeile.IndexOf("42....+")
                        ' IndexOf matches the marker literally, dots included, and finds only its
                        ' first occurrence; pos > 0 also skips a marker at column 0. The two
                        ' characters after the seven-character marker are the header number and
                        ' the next six are its field, so the line needs at least pos + 15
                        ' characters or Substring throws.
                        If pos > 0 Then
                            headerNr = CInt(qzeile.Substring(pos + 7, 2))
                            headerTxt = qzeile.Substring(pos + 9, 6)
                            Headerzuordnung(fliste, strecke, headerNr, headerTxt)
                        End If

                        ' Markers 43 to 49 are searched the same way on the same line, so one "41"
                        ' line can set up to eight headers, applied in marker order.
                        pos = qzeile.IndexOf("43....+")
                        If pos > 0 Then
                            headerNr = CInt(qzeile.Substring(pos + 7, 2))
                            headerTxt = qzeile.Substring(pos + 9, 6)
                            Headerzuordnung(fliste, strecke, headerNr, headerTxt)
                        End If

                        pos = qzeile.IndexOf("44....+")
                        If pos > 0 Then
                            headerNr = CInt(qzeile.Substring(pos + 7, 2))
                            headerTxt = qzeile.Substring(pos + 9, 6)
                            Headerzuordnung(fliste, strecke, headerNr, headerTxt)
                        End If

                        pos = qzeile.IndexOf("45....+")
                        If pos > 0 Then
                            headerNr = CInt(qzeile.Substring(pos + 7, 2))
                            headerTxt = qzeile.Substring(pos + 9, 6)
                            Headerzuordnung(fliste, strecke, headerNr, headerTxt)
                        End If

                        pos = qzeile.IndexOf("46....+")
                        If pos > 0 Then
                            headerNr = CInt(qzeile.Substring(pos + 7, 2))
                            headerTxt = qzeile.Substring(pos + 9, 6)
                            Headerzuordnung(fliste, strecke, headerNr, headerTxt)
                        End If

                        pos = qzeile.IndexOf("47....+")
                        If pos > 0 Then
                            headerNr = CInt(qzeile.Substring(pos + 7, 2))
                            headerTxt = qzeile.Substring(pos + 9, 6)
                            Headerzuordnung(fliste, strecke, headerNr, headerTxt)
                        End If

                        pos = qzeile.IndexOf("48....+")
                        If pos > 0 Then
                            headerNr = CInt(qzeile.Substring(pos + 7, 2))
                            headerTxt = qzeile.Substring(pos + 9, 6)
                            Headerzuordnung(fliste, strecke, headerNr, headerTxt)
                        End If

                        pos = qzeile.IndexOf("49....+")
                        If pos > 0 Then
                            headerNr = CInt(qzeile.Substring(pos + 7, 2))
                            headerTxt = qzeile.Substring(pos + 9, 6)
                            Headerzuordnung(fliste, strecke, headerNr, headerTxt)
                        End If

                    End If

                    ' Ablesedaten zuordnen -----------------------------------------------------------------
                    '                  1         2..   3         4         5
                    '        0123456789012345678901234567890123456789012345........
                    '        vv aaa  s mmm++aaaaaaaammm+sppprrrrrrrsmmm++rrraaaaa
                    '        32333 0 661+08348135    + 13335 8348135    +..00620a
                    'oder    32331 6 82 +    1225     + 34295    1249     + 7 0640
                    '        331126011+066658090277 -   0027 0009029122 - .......
                    '        331126011+06570300426 +  0000610 0042650 +  .......
                    '        32331 6 661+    0936     + 39671    0942     + ...0900
                    '                10        20        30        40        50
                    If qzeile.Length > 46 Then

                        ' Only lines of at least 47 characters get here, which covers the reading
                        ' at columns 41 to 46; lines with any other code at columns 32 to 34 are
                        ' skipped.
                        If qzeile.Substring(32, 3) = "331" Or qzeile.Substring(32, 3) = "332" Then

                            ' The same code at columns 32..34 as on the previous line marks a
                            ' repeated reading. Stepping back one slot makes it overwrite the
                            ' earlier reading instead of opening a new pair. The previous line is
                            ' compared only when it is long enough to hold columns 32..34.
                            If zeilevorher.Length > 34 AndAlso qzeile.Substring(32, 3) = zeilevorher.Substring(32, 3) Then
                                nrablesungen = nrablesungen - 1
                            End If

                            ' Moves to the next slot. When the counter reaches 2, the pair in
                            ' slots 0 and 1 becomes a stand and this reading starts a new pair in
                            ' slot 0. Traced over four readings, the counter goes 0, 1, 2 (reset
                            ' to 0 after storing a stand), 1.
                            nrablesungen = nrablesungen + 1
                            If nrablesungen > 1 Then
                                nrstaende = nrstaende + 1
                                Standzuordnung(fliste, strecke, nrstaende, nrablesungen, zw, abl)
                                nrablesungen = 0
                            End If

                            ' 01234567890123456789012345678901234
                            ' 331126011+066650090277 -   0027 00190291 

                            zw(nrablesungen) = CDbl(qzeile.Substring(23, 8)) / 1000

                            ' Columns 23 to 30 hold the distance as digits, divided by 1000 by
                            ' default or by 100000 when column 21 is "8": "00012345" gives 12.345
                            ' or 0.12345.
                            If qzeile.Substring(21, 1) = "8" Then
                                zw(nrablesungen) = CDbl(qzeile.Substring(23, 8)) / 100000
                            End If

                            ' The reading is kept as an unscaled integer, so "012345" gives 12345.
                            abl(nrablesungen) = CLng(qzeile.Substring(41, 6))
                        End If

                    End If

                End If

                ' Set for every line, short ones included, so a repeat is found only when two
                ' reading lines follow each other directly.
                zeilevorher = qzeile
            Loop Until qzeile Is Nothing

            ' End of file closes the last section as a marker would; without any marker the
            ' counter ends at 0 and nothing is written.
            nrstrecken = nrstrecken + 1
            If nrstrecken > 0 Then

                ' auslesen abgeschlossen - letzten Stand schließen
                If nrablesungen > 0 Then
                    nrstaende = nrstaende + 1
                    Standzuordnung(fliste, strecke, nrstaende, nrablesungen, zw, abl)
                End If

                ' und letzte Strecke schließen
                strecke.strecke = nrstrecken
                strecke.staende = nrstaende + 1
                StreckeBilden(fliste, dliste, strecke)

            End If

        Catch ex As Exception
            ' Logs the current point ids, the exception text and the line being read when it
            ' failed; the current section is not written, while earlier ones stay in dliste.
            fliste.Add(strecke.apkz & " - " & strecke.epkz & ex.Message & " in Zeile: " & qzeile)
            Return -1
        Finally
            ' Runs on every exit, including the Return -1 above, so the file is closed once
            ' reading stops.
            qtr.Close()
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' Same section and pairing logic as Datei_Leica, but for the NA3000 layout: only header marker
    ''' 42 is searched, and distance and reading carry scale digits at columns 21 and 37. Lines
    ''' shorter than 32 characters are skipped entirely, which also keeps the "83" and "41" tests in
    ''' range.
    ''' </summary>
    Public Shared Function Datei_Leica_NA3000(ByRef fliste As List(Of String), ByRef dliste As List(Of String), ByVal qdatei As String) As Integer

        ' --------------------------------------------------------------------------------
        ' Übertragen der Daten aus den Leica Rohdatendateien (NA 3000) in eine Liste

        Dim qtr As StreamReader = New System.IO.StreamReader(qdatei)
        Dim qzeile As String = ""
        ' Starts as 99 spaces, so the first reading line has a previous line to compare against
        ' whose blank columns never match a reading code.
        Dim zeilevorher As String = Space(99)

        Dim nrstrecken As Integer = -1              'Streckenzähler
        Dim nrstaende As Integer = -1               'Anzahl Stände
        Dim nrablesungen As Integer = -1            'Ablesungszähler

        Dim strecke As TStrecke
        Dim headerNr As Integer
        Dim headerTxt As String

        Dim zw(3) As Double
        Dim abl(3) As Long

        strecke.stand = New List(Of TStand)
        strecke.version = 11
        strecke.ablesefolge = 0
        strecke.apkz = "Punktkennzeichen ungültig. Headereingabe prüfen!"
        strecke.epkz = "Punktkennzeichen ungültig. Headereingabe prüfen!"

        Try

            ' ab hier: Sequential Read ---------------------------------------------------------------------------------------------------
            Do
                qzeile = qtr.ReadLine()

                If qzeile Is Nothing Then Exit Do

                If qzeile.Length > 31 Then

                    ' neue Strecke -------------------------------------------------------------------------
                    If qzeile.Substring(16, 2) = "83" Then

                        ' neuer Datensatz mit Kennung "83" gefunden
                        nrstrecken = nrstrecken + 1
                        If nrstrecken > 0 Then

                            ' vorheriger Stand abschließen
                            If nrablesungen > 0 Then
                                nrstaende = nrstaende + 1
                                Standzuordnung(fliste, strecke, nrstaende, nrablesungen, zw, abl)
                            End If

                            ' letzte Strecke schließen and add to list
                            strecke.strecke = nrstrecken
                            strecke.staende = nrstaende + 1
                            StreckeBilden(fliste, dliste, strecke)

                            'nächste Strecke initialisieren
                            strecke.version = 11
                            strecke.staende = 0
                            strecke.stand.Clear()
                            nrstaende = -1
                            nrablesungen = -1
                        End If

                    End If

                    ' Streckendaten zuordnen ---------------------------------------------------------------
                    If qzeile.Substring(0, 2) = "41" Then


                        ' Blockkennung Leica
                        '   ........................................
                        '   41uu620VbbbbZeitpunkt
                        '   41uu810...A1..6667891101112131415.....
                        '   .........1..v.../../////../../../../..
                        '   ........................................

                        ' Wichtig: 
                        ' der Timecode (z.B. 0620) wird nicht geparst!!!

                        ' ---------------------------
                        Dim pos As Integer = qzeile.IndexOf("42....+")
                        ' Only marker 42 is looked for in this format, so a "41" line sets at most
                        ' one header.
                        If pos > 0 Then
                            headerNr = CInt(qzeile.Substring(pos + 7, 2))
                            headerTxt = qzeile.Substring(pos + 9, 6)
                            Headerzuordnung(fliste, strecke, headerNr, headerTxt)
                        End If

                    End If

                    ' Ablesedaten zuordnen -----------------------------------------------------------------
                    '                  1         2..   3         4         5
                    '        01234567890123456789012345678901234567890123456.........
                    '        32332 6 661+0936     + 39671    0942     + ...0620.....................
                    '                10        20        30        40        50
                    If qzeile.Length > 47 Then

                        ' The reading tests read up to column 46, and the surrounding check
                        ' requires at least 48 characters.
                        If qzeile.Substring(32, 3) = "331" Or qzeile.Substring(32, 3) = "332" Then

                            ' As in Datei_Leica, equal codes on two directly following reading
                            ' lines step back one slot so the later reading replaces the earlier
                            ' one; here the previous line must also be longer than 47 characters.
                            If zeilevorher.Length > 47 Then
                                If qzeile.Substring(32, 3) = zeilevorher.Substring(32, 3) Then
                                    nrablesungen = nrablesungen - 1
                                End If
                            End If

                            ' Pair completion works as in Datei_Leica: at 2 the pair in slots 0
                            ' and 1 becomes a stand and the counter restarts at 0.
                            nrablesungen = nrablesungen + 1
                            If nrablesungen > 1 Then
                                nrstaende = nrstaende + 1
                                Standzuordnung(fliste, strecke, nrstaende, nrablesungen, zw, abl)
                                nrablesungen = 0
                            End If

                            ' 01234567890123456789012345678901234
                            ' 32331266066650090277 -   0027 00190291

                            zw(nrablesungen) = CDbl(qzeile.Substring(23, 8))

                            ' Column 21 sets the divisor: "0" gives 1000, "6" gives 10000, "8"
                            ' gives 100000, and anything else leaves the raw number, so "00012345"
                            ' with "6" gives 1.2345.
                            If qzeile.Substring(21, 1) = "0" Then zw(nrablesungen) /= 1000D
                            If qzeile.Substring(21, 1) = "6" Then zw(nrablesungen) /= 10000D
                            If qzeile.Substring(21, 1) = "8" Then zw(nrablesungen) /= 100000D

                            ' Eight digits from columns 39 to 46 are then scaled by column 37: "0"
                            ' multiplies by 100, "6" by 10, and others leave the value, so
                            ' "00001234" gives 123400, 12340 or 1234.
                            abl(nrablesungen) = CLng(qzeile.Substring(39, 8))

                            If qzeile.Substring(37, 1) = "0" Then abl(nrablesungen) *= 100L
                            If qzeile.Substring(37, 1) = "6" Then abl(nrablesungen) *= 10L
                        End If

                    End If

                End If

                ' Stored for the next line's repeat check, whatever its length.
                zeilevorher = qzeile
            Loop Until qzeile Is Nothing

            ' End of file closes the last section exactly as in Datei_Leica.
            nrstrecken = nrstrecken + 1
            If nrstrecken > 0 Then

                ' auslesen abgeschlossen - letzten Stand schließen
                If nrablesungen > 0 Then
                    nrstaende = nrstaende + 1
                    Standzuordnung(fliste, strecke, nrstaende, nrablesungen, zw, abl)
                End If

                ' und letzte Strecke schließen
                strecke.strecke = nrstrecken
                strecke.staende = nrstaende + 1
                StreckeBilden(fliste, dliste, strecke)

            End If

        Catch ex As Exception
            ' As in Datei_Leica, the message holds the point ids, the exception text and the
            ' failing line, and the current section is not written.
            fliste.Add(strecke.apkz & " - " & strecke.epkz & ex.Message & " in Zeile: " & qzeile)
            Return -1
        Finally
            qtr.Close()
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' Reads the NA3003 layout with the same section, header 42 and reading logic as
    ''' Datei_Leica_NA3000, but marks repeats differently. Instead of comparing with the previous
    ''' line, a "41" line with 332 or 331 at columns 12 to 14 moves the slot counter back by one or
    ''' two before the next reading arrives. Returns 0, or -1 after logging an exception to fliste.
    ''' </summary>
    Public Shared Function Datei_Leica_NA3003(ByRef fliste As List(Of String), ByRef dliste As List(Of String), ByVal qdatei As String) As Integer

        ' --------------------------------------------------------------------------------
        ' Übertragen der Daten aus den Leica Rohdatendateien (NA 3003) in eine Liste

        Dim qtr As StreamReader = New System.IO.StreamReader(qdatei)
        Dim qzeile As String = ""

        Dim nrstrecken As Integer = -1              'Streckenzähler
        Dim nrstaende As Integer = -1               'Anzahl Stände
        Dim nrablesungen As Integer = -1            'Ablesungszähler

        Dim strecke As TStrecke
        Dim headerNr As Integer
        Dim headerTxt As String

        Dim zw(3) As Double
        Dim abl(3) As Long

        strecke.stand = New List(Of TStand)
        strecke.version = 11
        strecke.ablesefolge = 0
        strecke.apkz = "Punktkennzeichen ungültig. Headereingabe prüfen!"
        strecke.epkz = "Punktkennzeichen ungültig. Headereingabe prüfen!"

        Try

            ' ab hier: Sequential Read ---------------------------------------------------------------------------------------------------
            Do
                qzeile = qtr.ReadLine()

                If qzeile Is Nothing Then Exit Do

                ' neue Strecke -------------------------------------------------------------------------
                If qzeile.Length > 31 Then
                    If qzeile.Substring(16, 2) = "83" Then

                        ' neuer Datensatz mit Kennung "83" gefunden
                        nrstrecken = nrstrecken + 1
                        If nrstrecken > 0 Then

                            ' vorheriger Stand abschließen
                            If nrablesungen > 0 Then
                                nrstaende = nrstaende + 1
                                Standzuordnung(fliste, strecke, nrstaende, nrablesungen, zw, abl)
                            End If

                            ' letzte Strecke schließen and add to list
                            strecke.strecke = nrstrecken
                            strecke.staende = nrstaende + 1
                            StreckeBilden(fliste, dliste, strecke)

                            'nächste Strecke initialisieren
                            strecke.version = 11
                            strecke.staende = 0
                            strecke.stand.Clear()
                            nrstaende = -1
                            nrablesungen = -1
                        End If

                    End If
                End If

                ' Streckendaten zuordnen ---------------------------------------------------------------
                If qzeile.Length > 31 Then
                    If qzeile.Substring(0, 2) = "41" Then


                        ' Blockkennung Leica
                        '   ........................................
                        '   41uu620VbbbbZeitpunkt
                        '   41uu810...A1..6667891101112131415.....
                        '   .........1..v.../../////../../../../..
                        '   ........................................

                        ' Wichtig: 
                        ' der Timecode (z.B. 0620) wird nicht geparst!!!

                        ' ---------------------------
                        Dim pos As Integer = qzeile.IndexOf("42....+")
                        If pos > 0 Then
                            headerNr = CInt(qzeile.Substring(pos + 7, 2))
                            headerTxt = qzeile.Substring(pos + 9, 6)
                            Headerzuordnung(fliste, strecke, headerNr, headerTxt)
                        End If

                    End If
                End If

                ' Runs on every line of at least 16 characters, after the section check, so a step
                ' back made here applies to the readings that follow.
                If qzeile.Length > 15 Then
                    If qzeile.Substring(0, 2) = "41" Then
                        If qzeile.Substring(12, 3) = "332" Then
                            ' 332 steps back one slot: with a full pair held (counter 1), the next
                            ' reading lands in slot 1 again and replaces the second reading.
                            nrablesungen = nrablesungen - 1
                        End If

                        If qzeile.Substring(12, 3) = "331" Then
                            ' 331 steps back two slots: from counter 1 it goes to -1, so the next
                            ' two readings refill slots 0 and 1 and replace the whole pair.
                            nrablesungen = nrablesungen - 2
                        End If
                    End If
                End If

                ' Ablesedaten zuordnen -----------------------------------------------------------------
                '                  1         2..   3         4         5
                '        01234567890123456789012345678901234567890123456.........
                '        32332 6 661+0936     + 39671    0942     + ...0620.....................
                '                10        20        30        40        50
                If qzeile.Length > 47 Then
                    ' Reading lines need at least 48 characters; counter handling and scaling
                    ' match Datei_Leica_NA3000, apart from the previous-line comparison.
                    If qzeile.Substring(32, 3) = "331" Or qzeile.Substring(32, 3) = "332" Then

                        nrablesungen = nrablesungen + 1
                        If nrablesungen > 1 Then
                            nrstaende = nrstaende + 1
                            Standzuordnung(fliste, strecke, nrstaende, nrablesungen, zw, abl)
                            nrablesungen = 0
                        End If

                        ' 01234567890123456789012345678901234567890123456..
                        '        32332 6 661+0936     + 39671    0942     + ...0620
                        ' 01234567890123456789012345678901234567890123456
                        ' 32331266066650090277 -   0027 00190291

                        zw(nrablesungen) = CDbl(qzeile.Substring(23, 8))

                        If qzeile.Substring(21, 1) = "0" Then zw(nrablesungen) /= 1000D
                        If qzeile.Substring(21, 1) = "6" Then zw(nrablesungen) /= 10000D
                        If qzeile.Substring(21, 1) = "8" Then zw(nrablesungen) /= 100000D

                        abl(nrablesungen) = CLng(qzeile.Substring(39, 8))

                        If qzeile.Substring(37, 1) = "0" Then abl(nrablesungen) *= 100L
                        If qzeile.Substring(37, 1) = "6" Then abl(nrablesungen) *= 10L
                    End If
                End If

            Loop Until qzeile Is Nothing

            ' Closing at end of file matches the other Leica readers.
            nrstrecken = nrstrecken + 1
            If nrstrecken > 0 Then

                ' auslesen abgeschlossen - letzten Stand schließen
                If nrablesungen > 0 Then
                    nrstaende = nrstaende + 1
                    Standzuordnung(fliste, strecke, nrstaende, nrablesungen, zw, abl)
                End If

                ' und letzte Strecke schließen
                strecke.strecke = nrstrecken
                strecke.staende = nrstaende + 1
                StreckeBilden(fliste, dliste, strecke)

            End If

        Catch ex As Exception
            fliste.Add(strecke.apkz & " - " & strecke.epkz & ex.Message & " in Zeile: " & qzeile)
            Return -1
        Finally
            qtr.Close()
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' Reads DNA03 and LS15 files with the marker search of Datei_Leica and the scaling of
    ''' Datei_Leica_NA3000, but ignores every header and reading line until the first "83" section
    ''' marker. No repeat detection is done, so every 331 or 332 line counts as a new reading.
    ''' Returns 0, or -1 after logging an exception to fliste.
    ''' </summary>
    Public Shared Function Datei_Leica_DNA03(ByRef fliste As List(Of String), ByRef dliste As List(Of String), ByVal qdatei As String) As Integer

        ' --------------------------------------------------------------------------------
        ' Übertragen der Daten aus den Leica Rohdatendateien (DNA03/LS15) in eine Liste
        Dim qtr As StreamReader = New System.IO.StreamReader(qdatei)
        Dim qzeile As String = ""

        Dim nrstrecken As Integer = -1              'Streckenzähler
        Dim nrstaende As Integer = -1               'Anzahl Stände
        Dim nrablesungen As Integer = -1            'Ablesungszähler

        Dim strecke As TStrecke
        Dim headerNr As Integer
        Dim headerTxt As String

        Dim zw(3) As Double
        Dim abl(3) As Long
        ' Stays False until the first section marker and is never reset, so everything before that
        ' marker is skipped.
        Dim gdmFormatierung As Boolean = False

        strecke.stand = New List(Of TStand)
        strecke.version = 11
        strecke.ablesefolge = 0
        strecke.apkz = "Punktkennzeichen ungültig. Headereingabe prüfen!"
        strecke.epkz = "Punktkennzeichen ungültig. Headereingabe prüfen!"

        Try

            ' ab hier: Sequential Read ------------------------------------------------------------------------------------------
            Do
                qzeile = qtr.ReadLine()

                If qzeile Is Nothing Then Exit Do

                ' neue Strecke -------------------------------------------------------------------------
                If qzeile.Length > 31 Then
                    If qzeile.Substring(16, 2) = "83" Then

                        ' neuer Datensatz mit Kennung "83" gefunden
                        gdmFormatierung = True
                        nrstrecken = nrstrecken + 1
                        If nrstrecken > 0 Then

                            ' vorheriger Stand abschließen
                            If nrablesungen > 0 Then
                                nrstaende = nrstaende + 1
                                Standzuordnung(fliste, strecke, nrstaende, nrablesungen, zw, abl)
                            End If

                            ' letzte Strecke schließen and add to list
                            strecke.strecke = nrstrecken
                            strecke.staende = nrstaende + 1
                            StreckeBilden(fliste, dliste, strecke)

                            'nächste Strecke initialisieren
                            strecke.version = 11
                            strecke.staende = 0
                            strecke.stand.Clear()
                            nrstaende = -1
                            nrablesungen = -1
                        End If

                    End If
                End If

                ' Lines before the first marker are ignored here, so readings cannot collect ahead
                ' of the first section as they can in the other Leica readers.
                If gdmFormatierung Then

                    ' Streckendaten zuordnen ---------------------------------------------------------------
                    If qzeile.Length > 1 AndAlso qzeile.Substring(0, 2) = "41" Then


                        ' Blockkennung Leica
                        '   ........................................
                        '   41uu620VbbbbZeitpunkt
                        '   41uu810...A1..6667891101112131415.....
                        '   .........1..v.../../////../../../../..
                        '   ........................................

                        ' Wichtig: 
                        ' der Timecode (z.B. 0620) wird nicht geparst!!!

                        ' ---------------------------
                        Dim pos As Integer = qzeile.IndexOf("42....+")
                        ' The length guard above lets the "41" test run on any line of at least
                        ' two characters; markers 42 to 49 are then searched as in Datei_Leica.
                        If pos > 0 Then
                            headerNr = CInt(qzeile.Substring(pos + 7, 2))
                            headerTxt = qzeile.Substring(pos + 9, 6)
                            Headerzuordnung(fliste, strecke, headerNr, headerTxt)
                        End If

                        pos = qzeile.IndexOf("43....+")
                        If pos > 0 Then
                            headerNr = CInt(qzeile.Substring(pos + 7, 2))
                            headerTxt = qzeile.Substring(pos + 9, 6)
                            Headerzuordnung(fliste, strecke, headerNr, headerTxt)
                        End If

                        pos = qzeile.IndexOf("44....+")
                        If pos > 0 Then
                            headerNr = CInt(qzeile.Substring(pos + 7, 2))
                            headerTxt = qzeile.Substring(pos + 9, 6)
                            Headerzuordnung(fliste, strecke, headerNr, headerTxt)
                        End If

                        pos = qzeile.IndexOf("45....+")
                        If pos > 0 Then
                            headerNr = CInt(qzeile.Substring(pos + 7, 2))
                            headerTxt = qzeile.Substring(pos + 9, 6)
                            Headerzuordnung(fliste, strecke, headerNr, headerTxt)
                        End If

                        pos = qzeile.IndexOf("46....+")
                        If pos > 0 Then
                            headerNr = CInt(qzeile.Substring(pos + 7, 2))
                            headerTxt = qzeile.Substring(pos + 9, 6)
                            Headerzuordnung(fliste, strecke, headerNr, headerTxt)
                        End If

                        pos = qzeile.IndexOf("47....+")
                        If pos > 0 Then
                            headerNr = CInt(qzeile.Substring(pos + 7, 2))
                            headerTxt = qzeile.Substring(pos + 9, 6)
                            Headerzuordnung(fliste, strecke, headerNr, headerTxt)
                        End If

                        pos = qzeile.IndexOf("48....+")
                        If pos > 0 Then
                            headerNr = CInt(qzeile.Substring(pos + 7, 2))
                            headerTxt = qzeile.Substring(pos + 9, 6)
                            Headerzuordnung(fliste, strecke, headerNr, headerTxt)
                        End If

                        pos = qzeile.IndexOf("49....+")
                        If pos > 0 Then
                            headerNr = CInt(qzeile.Substring(pos + 7, 2))
                            headerTxt = qzeile.Substring(pos + 9, 6)
                            Headerzuordnung(fliste, strecke, headerNr, headerTxt)
                        End If

                    End If

                    ' Ablesedaten zuordnen -----------------------------------------------------------------
                    '                  1         2..   3         4         5
                    '        01234567890123456789012345678901234567890123456.........
                    '        32332 6 661+0936     + 39671    0942     + ...0620.....................
                    '                10        20        30        40        50
                    If qzeile.Length > 47 Then
                        ' Every 331 or 332 line is a new reading; the pairing and the column
                        ' scaling match Datei_Leica_NA3000.
                        If qzeile.Substring(32, 3) = "331" Or qzeile.Substring(32, 3) = "332" Then

                            nrablesungen = nrablesungen + 1
                            If nrablesungen > 1 Then
                                nrstaende = nrstaende + 1
                                Standzuordnung(fliste, strecke, nrstaende, nrablesungen, zw, abl)
                                nrablesungen = 0
                            End If

                            ' 01234567890123456789012345678901234567890123456..
                            '        32332 6 661+0936     + 39671    0942     + ...0620
                            ' 01234567890123456789012345678901234567890123456
                            ' 32331266066650090277 -   0027 00190291

                            zw(nrablesungen) = CDbl(qzeile.Substring(23, 8))

                            If qzeile.Substring(21, 1) = "0" Then zw(nrablesungen) /= 1000D
                            If qzeile.Substring(21, 1) = "6" Then zw(nrablesungen) /= 10000D
                            If qzeile.Substring(21, 1) = "8" Then zw(nrablesungen) /= 100000D

                            abl(nrablesungen) = CLng(qzeile.Substring(39, 8))

                            If qzeile.Substring(37, 1) = "0" Then abl(nrablesungen) *= 100L
                            If qzeile.Substring(37, 1) = "6" Then abl(nrablesungen) *= 10L
                        End If
                    End If

                End If

            Loop Until qzeile Is Nothing

            ' The last section is closed at end of file; if no marker was seen nothing is written,
            ' because gdmFormatierung also kept all readings out.
            nrstrecken = nrstrecken + 1
            If nrstrecken > 0 Then

                ' auslesen abgeschlossen - letzten Stand schließen
                If nrablesungen > 0 Then
                    nrstaende = nrstaende + 1
                    Standzuordnung(fliste, strecke, nrstaende, nrablesungen, zw, abl)
                End If

                ' und letzte Strecke schließen
                strecke.strecke = nrstrecken
                strecke.staende = nrstaende + 1
                StreckeBilden(fliste, dliste, strecke)

            End If

        Catch ex As Exception
            fliste.Add(strecke.apkz & " - " & strecke.epkz & ex.Message & " in Zeile: " & qzeile)
            Return -1
        Finally
            qtr.Close()
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' Reads Zeiss Rec500 files, where a "Zugbeginn" line opens a section and a "Zugende" line
    ''' writes it. The column of "Zugbeginn" picks one of two line layouts, and headers and readings
    ''' are parsed only while one of them is active. Readings are decimal numbers with a point,
    ''' scaled to integers, and pairing works as in the Leica readers. Only a "Zugende" line writes
    ''' a section, so nothing after the last one reaches dliste.
    ''' </summary>
    Public Shared Function Datei_Zeiss(ByRef fliste As List(Of String), ByRef dliste As List(Of String), ByVal qdatei As String) As Integer

        ' --------------------------------------------------------------------------------
        ' Übertragen der Daten aus den Zeiss Rohdatendateien (Rec500) in eine Liste

        Dim qtr As StreamReader = New System.IO.StreamReader(qdatei)
        Dim qzeile As String = ""

        ' The line layout: 1 after "Zugbeginn" at column 21, 2 after "Zugbeginn" at column 8, and 0
        ' after "Zugende". Headers and readings are parsed only while it is 1 or 2.
        Dim zugformat As Integer = 0                ' aktuelle vorwärts/rückwärts
        ' Starts at 0, unlike the Leica readers, because a section is written only at its end
        ' marker, so the first "Zugende" writes section 1.
        Dim nrstrecken As Integer = 0               ' Streckenzähler
        Dim nrstaende As Integer = -1               ' Anzahl Vertikalloops
        Dim nrablesungen As Integer = -1            ' Ablesungszähler

        Dim strecke As TStrecke
        Dim headerNr As Integer
        Dim headerTxt As String

        Dim zw(3) As Double
        Dim abl(3) As Long

        strecke.stand = New List(Of TStand)
        strecke.version = 11
        strecke.ablesefolge = 0
        strecke.apkz = "Punktkennzeichen ungültig. Headereingabe prüfen!"
        strecke.epkz = "Punktkennzeichen ungültig. Headereingabe prüfen!"

        Try

            ' ab hier: Sequential Read ---------------------------------------------------------------------------------------------------
            Do
                qzeile = qtr.ReadLine()

                If qzeile Is Nothing Then Exit Do

                ' Only lines of 30 characters or more are examined, which keeps every fixed column
                ' test up to column 29 below in range; And and Or do not short-circuit, so all
                ' their operands are evaluated.
                If qzeile.Length > 29 Then

                    'neue Strecke starten ?
                    If qzeile.IndexOf("Zugbeginn") = 21 Then zugformat = 1
                    ' The start marker must sit exactly at column 21 or 8; anywhere else it leaves
                    ' the layout unchanged.
                    If qzeile.IndexOf("Zugbeginn") = 8 Then zugformat = 2

                    'Strecke beendet ?
                    If qzeile.IndexOf("Zugende") > 0 Then

                        ' Clearing the layout first means the following lines are ignored until
                        ' the next start marker; any "Zugende" past column 0 writes a section,
                        ' even without a start marker before it.
                        zugformat = 0
                        nrstrecken = nrstrecken + 1
                        ' Always true here, since the counter starts at 0 and was just raised.
                        If nrstrecken > 0 Then

                            ' vorheriger Stand abschließen
                            If nrablesungen > 0 Then
                                nrstaende = nrstaende + 1
                                Standzuordnung(fliste, strecke, nrstaende, nrablesungen, zw, abl)
                            End If

                            ' letzte Strecke schließen and add to list
                            strecke.strecke = nrstrecken
                            strecke.staende = nrstaende + 1
                            StreckeBilden(fliste, dliste, strecke)

                            'nächste Strecke initialisieren
                            strecke.version = 11
                            strecke.staende = 0
                            strecke.stand.Clear()
                            nrstaende = -1
                            nrablesungen = -1
                        End If
                    End If

                    ' Headerdaten suchen (nur 1 x)
                    '   ........................................
                    '   41uu620VbbbbZeitpunkt
                    '   41uu810...A1..6667891101112131415.....
                    '   .........1..v.../../////../../../../..
                    '   ........................................
                    ' Zugbeginn bei 21
                    If zugformat = 1 And qzeile.Substring(23, 1) = "." And qzeile.Substring(26, 1) <> "." Then
                        ' Layout 1 header lines have a point at column 23 and none at column 26:
                        ' the two digits at columns 21 and 22 are the header number, and six
                        ' characters from column 24 are its field. A second header on the same
                        ' line sits ten columns further on, with its point at column 33.
                        If qzeile.Substring(23, 1) = "." Then
                            headerNr = CInt(qzeile.Substring(21, 2))
                            headerTxt = qzeile.Substring(24, 6)
                            Headerzuordnung(fliste, strecke, headerNr, headerTxt)
                        End If

                        If qzeile.Substring(33, 1) = "." Then
                            headerNr = CInt(qzeile.Substring(31, 2))
                            headerTxt = qzeile.Substring(34, 6)
                            Headerzuordnung(fliste, strecke, headerNr, headerTxt)
                        End If
                    End If

                    ' ab Zugbeginn bei 8
                    If zugformat = 2 And qzeile.Substring(10, 1) = "." And qzeile.Substring(13, 1) <> "." Then
                        ' Layout 2 uses the same pattern shifted to start at column 8, with a
                        ' second header at column 18.
                        If qzeile.Substring(10, 1) = "." Then
                            headerNr = CInt(qzeile.Substring(8, 2))
                            headerTxt = qzeile.Substring(11, 6)
                            Headerzuordnung(fliste, strecke, headerNr, headerTxt)
                        End If

                        If qzeile.Substring(20, 1) = "." Then
                            headerNr = CInt(qzeile.Substring(18, 2))
                            headerTxt = qzeile.Substring(21, 6)
                            Headerzuordnung(fliste, strecke, headerNr, headerTxt)
                        End If
                    End If

                    ' Ablesedaten suchen
                    '   ........................................
                    '   41uu810...A1..6667891101112131415.....
                    '   .........1..v.../../////../../../../..
                    '   ........................................


                    ' 1         2         3         4         5         6
                    '.............1....v....2....v....3....v....4....v....5....v....6....v....
                    '  60.0100=25.0910 L 2301+07374079.5775700  77  171 + 023148211.  .000800
                    '  60.0300=150.1278 1676 E 250 335 E 165 190L 230+0736 6337@@@@@@@@ @@@@@@

                    ' nur bei bekannter Houngskonstante
                    If (qzeile.IndexOf("Lr") > 0 Or qzeile.IndexOf("Lv") > 0) AndAlso (zugformat = 1 And qzeile.Substring(29, 1) <> "#" Or zugformat = 2 And qzeile.Substring(16, 1) <> "#") Then

                        ' A reading line contains "Lr" or "Lv" past column 0 and has no "#" at
                        ' column 29 in layout 1 or column 16 in layout 2. And binds tighter than
                        ' Or, so each column test applies only with its own layout, and no line
                        ' counts while the layout is 0.
                        nrablesungen = nrablesungen + 1
                        If nrablesungen > 1 Then
                            nrstaende = nrstaende + 1
                            Standzuordnung(fliste, strecke, nrstaende, nrablesungen, zw, abl)
                            nrablesungen = 0
                        End If

                        ' Layout 1 takes the distance from columns 73 to 88 and the reading from
                        ' columns 51 to 65. The point is turned into a comma because CDbl parses
                        ' by the current culture, so this expects a comma as the decimal
                        ' separator. The reading is then multiplied by 100000 and rounded by CLng,
                        ' so "1.23456" gives 123456.
                        If zugformat = 1 Then
                            zw(nrablesungen) = CDbl(qzeile.Substring(73, 16).Replace(".", ","))
                            abl(nrablesungen) = CLng(CDbl(qzeile.Substring(51, 15).Replace(".", ",")) * 100000D)
                        End If

                        ' Layout 2 reads the distance from columns 52 to 65 and the reading from
                        ' columns 38 to 49, with the same conversion.
                        If zugformat = 2 Then
                            zw(nrablesungen) = CDbl(qzeile.Substring(52, 14).Replace(".", ","))
                            abl(nrablesungen) = CLng(CDbl(qzeile.Substring(38, 12).Replace(".", ",")) * 100000D)
                        End If

                    End If

                End If

            Loop Until qzeile Is Nothing

        Catch ex As Exception
            ' On an exception the section being collected is not written and -1 is returned;
            ' sections written at earlier "Zugende" lines stay in dliste.
            fliste.Add(strecke.apkz & " - " & strecke.epkz & ex.Message & " in Zeile: " & qzeile)
            Return -1
        Finally
            qtr.Close()
        End Try

        Return 0
    End Function

    Private Sub FrmUniform_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Preselects the first entry in the format list, so a format is chosen from the start.
        cmbQuelldateiFormat.SelectedIndex = 0
    End Sub

    Private Sub FrmUniform_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Both boxes start with the main form's text; setting the source text fires
        ' TxtQuelldatei_TextChanged, which colours the box by whether that text names an existing
        ' file.
        txtQuelldatei.Text = FrmMain.txtVerzeichnis.Text
        txtZieldatei.Text = FrmMain.txtVerzeichnis.Text

        ' Viewing the target and the log makes sense only after a run has produced them, and
        ' CmdStart_Click turns these buttons on.
        cmdZieldatei.Enabled = False
        cmdProtokoll.Enabled = False

        ' The error hint appears only after a run that logged messages.
        rtfFehlerhinweis.Visible = False

    End Sub

    Private Sub FrmUniform_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyValue = Keys.Escape Then Me.Close()
    End Sub


    Private Sub CmdBrowseQuelldatei_Click(sender As Object, e As EventArgs) Handles cmdBrowseQuelldatei.Click
        ' The dialog opens where the current source text points; on OK the new name fires
        ' TxtQuelldatei_TextChanged, which also proposes a target name.
        diaOpen.InitialDirectory = txtQuelldatei.Text
        diaOpen.DefaultExt = "*.*"
        diaOpen.Filter = "Alle Dateien (*.*)|*.*"
        diaOpen.FilterIndex = 0
        diaOpen.FileName = ""
        If diaOpen.ShowDialog() = DialogResult.OK Then txtQuelldatei.Text = diaOpen.FileName
    End Sub

    Private Sub CmdBrowseZieldatei_Click(sender As Object, e As EventArgs) Handles cmdBrowseZieldatei.Click
        diaDire.RootFolder = Environment.SpecialFolder.Desktop
        ' Browsing starts at the main form's text, not at the current target.
        diaDire.SelectedPath = FrmMain.txtVerzeichnis.Text

        If diaDire.ShowDialog() = DialogResult.OK Then
            ' Without this check a name like run.tag.txt would lose only .txt and become
            ' run.tag.tag.txt; other names such as run.dat become run.tag.txt in the chosen
            ' folder.
            If Not txtZieldatei.Text.EndsWith(".tag.txt") Then
                txtZieldatei.Text = diaDire.SelectedPath & "\" & Path.GetFileNameWithoutExtension(txtZieldatei.Text) & ".tag.txt"
            Else
                ' "run.tag.txt" keeps its name in the chosen folder.
                txtZieldatei.Text = diaDire.SelectedPath & "\" & Path.GetFileName(txtZieldatei.Text)
            End If
        End If

    End Sub

    Private Sub CmdStart_Click(sender As Object, e As EventArgs) Handles cmdStart.Click

        ' The checks run in this order and stop at the first failure, each with a message box, so
        ' nothing is read or written until all of them pass.
        If cmbQuelldateiFormat.Text.Length = 0 Then
            MessageBox.Show("Quelldatenformat nicht gewählt.", "Info - Datenumsetzung")
            Exit Sub
        End If

        If Not File.Exists(txtQuelldatei.Text) Then
            MessageBox.Show("Quelldatei nicht gefunden.", "Info - Datenumsetzung")
            Exit Sub
        End If

        If txtZieldatei.Text.Length = 0 Then
            MessageBox.Show("Zieldateiname nicht gewählt.", "Info - Datenumsetzung")
            Exit Sub
        End If

        If txtQuelldatei.Text = txtZieldatei.Text Then
            MessageBox.Show("Quelldateiname = Zieldateiname.", "Info - Datenumsetzung")
            Exit Sub
        End If

        If Not Directory.Exists(Path.GetDirectoryName(txtZieldatei.Text)) Then
            MessageBox.Show("Zielverzeichnis nicht gefunden.", "Info - Datenumsetzung")
            Exit Sub
        End If


        ' A target without an extension is refused; the log name below is built from the target
        ' name minus its extension.
        If Path.GetExtension(txtZieldatei.Text).Length = 0 Then
            MessageBox.Show("Zieldateiname ohne Extension ungültig.", "Info - Datenumsetzung")
            Exit Sub
        End If

        Dim flist As New List(Of String)
        Dim datei As String = Path.GetDirectoryName(txtZieldatei.Text) & "\" & Path.GetFileNameWithoutExtension(txtZieldatei.Text) & ".err.txt"
        Dim dlist As New List(Of String)

        ' Each known combo text picks one reader; the texts are distinct, so at most one branch
        ' runs, and an unknown text does nothing.
        If cmbQuelldateiFormat.Text = "Leica NA3000" Then

            ' The buttons are disabled while the reader runs on the UI thread. The reader's return
            ' value is not checked, so the target is written from dlist in any case and may hold
            ' only the sections finished before a failure.
            Me.Cursor = Cursors.WaitCursor
            cmdQuelldatei.Enabled = False
            cmdZieldatei.Enabled = False
            cmdProtokoll.Enabled = False
            rtfFehlerhinweis.Visible = False

            Datei_Leica_NA3000(flist, dlist, txtQuelldatei.Text)
            SaveListe(dlist, txtZieldatei.Text)

            cmdQuelldatei.Enabled = True
            cmdZieldatei.Enabled = True
            Me.Cursor = Cursors.Default

            'Protokoll anzeigen
            If flist.Count > 0 Then
                SaveListe(flist, datei)
                cmdProtokoll.Enabled = True
                rtfFehlerhinweis.Visible = True
            End If

        End If


        ' Same steps as the NA3000 branch, using the NA3003 reader.
        If cmbQuelldateiFormat.Text = "Leica NA3003" Then

            Me.Cursor = Cursors.WaitCursor
            cmdQuelldatei.Enabled = False
            cmdZieldatei.Enabled = False
            cmdProtokoll.Enabled = False
            rtfFehlerhinweis.Visible = False

            Datei_Leica_NA3003(flist, dlist, txtQuelldatei.Text)
            SaveListe(dlist, txtZieldatei.Text)


            cmdQuelldatei.Enabled = True
            cmdZieldatei.Enabled = True
            Me.Cursor = Cursors.Default

            'Protokoll anzeigen
            If flist.Count > 0 Then
                SaveListe(flist, datei)
                cmdProtokoll.Enabled = True
                rtfFehlerhinweis.Visible = True
            End If

        End If

        ' Same steps again, using the DNA03/LS15 reader.
        If cmbQuelldateiFormat.Text = "Leica DNA03 / LS15" Then

            Me.Cursor = Cursors.WaitCursor
            cmdQuelldatei.Enabled = False
            cmdZieldatei.Enabled = False
            cmdProtokoll.Enabled = False
            rtfFehlerhinweis.Visible = False

            Datei_Leica_DNA03(flist, dlist, txtQuelldatei.Text)
            SaveListe(dlist, txtZieldatei.Text)


            cmdQuelldatei.Enabled = True
            cmdZieldatei.Enabled = True
            Me.Cursor = Cursors.Default

            'Protokoll anzeigen
            If flist.Count > 0 Then
                SaveListe(flist, datei)
                cmdProtokoll.Enabled = True
                rtfFehlerhinweis.Visible = True
            End If

        End If

        ' Both Zeiss entries use the same reader.
        If cmbQuelldateiFormat.Text = "Zeiss M5" Or cmbQuelldateiFormat.Text = "Zeiss Rec500" Then

            Me.Cursor = Cursors.WaitCursor
            cmdQuelldatei.Enabled = False
            cmdZieldatei.Enabled = False
            cmdProtokoll.Enabled = False
            rtfFehlerhinweis.Visible = False

            Datei_Zeiss(flist, dlist, txtQuelldatei.Text)
            SaveListe(dlist, txtZieldatei.Text)

            cmdQuelldatei.Enabled = True
            cmdZieldatei.Enabled = True
            Me.Cursor = Cursors.Default

            'Protokoll anzeigen
            If flist.Count > 0 Then
                SaveListe(flist, datei)
                cmdProtokoll.Enabled = True
                rtfFehlerhinweis.Visible = True
            End If

        End If

    End Sub

    ' Dateien in Editor anzeigen --------------------------------------------------------------------
    Private Sub CmdQuelldatei_Click(sender As Object, e As EventArgs) Handles cmdQuelldatei.Click
        ' Opens whatever path the text box holds now, which may differ from the file used in the
        ' last run.
        DateiImEditorÖffnen(txtQuelldatei.Text)
    End Sub

    Private Sub CmdZieldatei_Click(sender As Object, e As EventArgs) Handles cmdZieldatei.Click
        DateiImEditorÖffnen(txtZieldatei.Text)
    End Sub

    Private Sub CmdProtokoll_Click(sender As Object, e As EventArgs) Handles cmdProtokoll.Click
        ' Rebuilds the log name the same way as CmdStart_Click from the current target text, so
        ' changing the target after a run points at a different log file.
        DateiImEditorÖffnen(Path.GetDirectoryName(txtZieldatei.Text) & "\" & Path.GetFileNameWithoutExtension(txtZieldatei.Text) & ".err.txt")
    End Sub

    ' Start nur möglich wenn Werte in Textboxen eingegeben sind -------------------------------------
    Private Sub TxtQuelldatei_TextChanged(sender As Object, e As EventArgs) Handles txtQuelldatei.TextChanged
        ' When the source exists, the box turns white and the target is replaced by a proposal
        ' next to it, so D:\data\run.dat gives D:\data\run.tag.txt; each such change overwrites a
        ' target typed before.
        If File.Exists(txtQuelldatei.Text) Then
            txtQuelldatei.BackColor = Color.White

            'Zieldatei-Vorschlag generieren
            txtZieldatei.Text = Path.GetDirectoryName(txtQuelldatei.Text) & "\" & Path.GetFileNameWithoutExtension(txtQuelldatei.Text) & ".tag.txt"

        Else
            txtQuelldatei.BackColor = Color.LightYellow
        End If

        ' A target equal to the source is coloured as a warning, and CmdStart_Click refuses the
        ' same case.
        If txtQuelldatei.Text = txtZieldatei.Text Then
            txtZieldatei.BackColor = Color.LightCoral
        Else
            txtZieldatei.BackColor = Color.White
        End If

    End Sub

    Private Sub TxtZieldatei_TextChanged(sender As Object, e As EventArgs) Handles txtZieldatei.TextChanged

    End Sub

    ' Ende des Formulars ----------------------------------------------------------------------------
    Private Sub CmdSchliessen_Click(sender As Object, e As EventArgs) Handles cmdSchliessen.Click
        Me.Close()
    End Sub

    ' Infos anzeigen --------------------------------------------------------------------------------
    Private Sub CmdInfo_Click(sender As Object, e As EventArgs) Handles cmdInfo.Click

        ' Fixed help text listing the steps and typical errors; it changes nothing on the form.
        MessageBox.Show("Ablauf:" & vbCrLf _
                        & vbCrLf & "1. Datenformat der Quelldatei wählen" _
                        & vbCrLf & "2. Dateiname der Quelldatei (Geräterohdatendatei) wählen" _
                        & vbCrLf & "3. Dateiname der Zieldatei (Tagesdatei) wählen" _
                        & vbCrLf & "4. 'Start' anklicken" _
                        & vbCrLf & "5. ab 1. wiederholen oder 'Schließen' anklicken" _
                        & vbCrLf _
                        & vbCrLf & "Mögliche Fehler:" _
                        & vbCrLf _
                        & vbCrLf & "- Es wurde nicht das richtige Datenformat der Quelldatei gewählt" _
                        & vbCrLf & "- Die Quelldatei wurde nicht gefunden" _
                        & vbCrLf & "- Die Quelldatei ist leer" _
                        & vbCrLf & "- Die Quelldatei hat nicht die richtige Datenstruktur" _
                        & vbCrLf & "- Für eine (evtl. die erste) Strecke sind keine Headerdaten erfasst" _
                        & vbCrLf & "- Wichtige, nicht veränderbare Headerdaten fehlen oder sind falsch" _
                        & vbCrLf _
                        & vbCrLf & "Weitere Fehlermeldungen können im Protokoll nachgelesen werden." _
                        & vbCrLf _
                        & vbCrLf & "Quelldateien die nicht existieren werden gelb gekennzeichnet." _
                        & vbCrLf & "Zieldateien die bereits existieren werden gelb gekennzeichnet.", "Info - Datenumsetzung")

    End Sub

End Class
