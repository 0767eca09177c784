' Checks input files for a measurement run and reports the problems it finds in a text listing.
' TestDAT loads the routes from the data file into the shared list dliste and checks their header
' codes against the key table sliste, their station readings, and how many distinct end points a
' start point with an 8 in its code has. TestLIN loads a line-course file and checks its point
' codes, marker strings and full-point fields. Headerdaten loads the same routes and writes a
' header listing. All three build messages in the shared list fliste, write it with SaveListe to
' errDatei, and return 0 or -1.
Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

#Region "Deklarationen"

#End Region 'Deklarationen

#Region "Methoden"

#Region "Datentest"
    Public Function TestDAT(errDatei As String, datDatei As String, schDatei As String) As Integer
        'Rückgabewert: =  0 -> kein Fehler
        '              = -1 -> Fehler

        Dim i As Integer = 0
        'Stand
        Dim a As TStand
        'Strecke
        Dim e, f As TStrecke
        'Verbindungsliste
        Dim verbinder As List(Of String)
        '________________________________________________________________
        fliste.Clear()
        ' dliste is cleared before loading so routes from an earlier run are not checked again
        ' alongside the new ones.
        dliste.Clear()

        ' Before any loading, both input paths must exist; a missing file aborts with a one-line
        ' message framed by the usual header and footer.
        If Not System.IO.File.Exists(datDatei) Then
            fliste.Add("Datendatei nicht gefunden. Abbruch.")

            ' Each Insert(0) pushes the previous lines down, so the five inserts run in reverse:
            ' the saved file starts with the separator, title, data file, key file and separator.
            fliste.Insert(0, "========================================================================================================================")
            fliste.Insert(0, "               " & schDatei & " (" & System.IO.File.GetLastWriteTime(schDatei).ToString & ")")
            fliste.Insert(0, "               " & datDatei & " (" & System.IO.File.GetLastWriteTime(datDatei).ToString & ")")
            fliste.Insert(0, "Zalvetix " & "(" & Versionen.Versionsnummer & ")" & " - Datentest")
            fliste.Insert(0, "========================================================================================================================")

            fliste.Add("========================================================================================================================")
            Call SaveListe(fliste, errDatei)
            Return -1

        ElseIf Not System.IO.File.Exists(schDatei) Then
            fliste.Add("Schlüsseldatei nicht gefunden. Abbruch.")

            fliste.Insert(0, "========================================================================================================================")
            fliste.Insert(0, "               " & schDatei & " (" & System.IO.File.GetLastWriteTime(schDatei).ToString & ")")
            fliste.Insert(0, "               " & datDatei & " (" & System.IO.File.GetLastWriteTime(datDatei).ToString & ")")
            fliste.Insert(0, "Zalvetix " & "(" & Versionen.Versionsnummer & ")" & " - Datentest")
            fliste.Insert(0, "========================================================================================================================")

            fliste.Add("========================================================================================================================")
            Call SaveListe(fliste, errDatei)
            Return -1

        End If
        'Strecken laden
        Call Strecken_Load(fliste, datDatei, dliste)

        'Headerdaten testen
        For Each e In dliste

            ' Every check on a route is an independent If, so one route can produce several
            ' messages, each prefixed with its start and end point codes. The version must be 11,
            ' 12, 13 or 14.
            If e.version <> 11 And e.version <> 12 And e.version <> 13 And e.version <> 14 Then fliste.Add(e.apkz & " - " & e.epkz & ": Versionskennung ungültig. Headereingabe prüfen!")
            If Not IsNumeric(e.arbeit) Then fliste.Add(e.apkz & " - " & e.epkz & ": Arbeitsnummer ungültig. Headereingabe prüfen!")
            If Not IsNumeric(e.datumstr) Then fliste.Add(e.apkz & " - " & e.epkz & ": Datum ungültig. Headereingabe prüfen!")
            If Not IsNumeric(e.zeit) Then fliste.Add(e.apkz & " - " & e.epkz & ": Zeit ungültig. Headereingabe prüfen!")
            If Not IsNumeric(e.linie) Then fliste.Add(e.apkz & " - " & e.epkz & ": Liniennummer ungültig. Headereingabe prüfen!")
            ' An empty lookup result from the key table sliste counts as an invalid code for that
            ' header field. The same rule is used for each text lookup below.
            If Schltab_Instrument_Text(sliste, e.instrument) = "" Then fliste.Add(e.apkz & " - " & e.epkz & ": Instrument ungültig. Headereingabe prüfen!")
            If Schltab_Beobachter_Text(sliste, e.beobachter) = "" Then fliste.Add(e.apkz & " - " & e.epkz & ": Beobachter ungültig. Headereingabe prüfen!")
            If Schltab_Messrichtung_Text(sliste, e.richtung) = "" Then fliste.Add(e.apkz & " - " & e.epkz & ": Messrichtung ungültig. Headereingabe prüfen!")
            If Schltab_Ablesefolge_Text(sliste, e.ablesefolge) = "" Then fliste.Add(e.apkz & " - " & e.epkz & ": Ablesefolge ungültig. Headereingabe prüfen!")
            If Schltab_Fehlergrenze_Text(sliste, e.genauigkeit) = "" Then fliste.Add(e.apkz & " - " & e.epkz & ": Fehlergrenze ungültig. Headereingabe prüfen!")
            ' The air temperature is the only header value checked against a numeric range (index
            ' 0 of the min and max entries), and the bounds are inclusive. With a minimum of -10
            ' and a maximum of 40, a value of 40 passes and 41 is reported.
            If Schltab_Lufttemperatur_Min_Wert(sliste, 0) > e.lu_temperatur Or Schltab_Lufttemperatur_Max_Wert(sliste, 0) < e.lu_temperatur Then fliste.Add(e.apkz & " - " & e.epkz & ": Lufttemperatur ungültig. Headereingabe prüfen!")
            If Schltab_Luftfeuchte_Text(sliste, e.lu_feuchte) = "" Then fliste.Add(e.apkz & " - " & e.epkz & ": Luftfeuchte ungültig. Headereingabe prüfen!")
            If Schltab_Latte1_Text(sliste, e.la_paar) = "" Then fliste.Add(e.apkz & " - " & e.epkz & ": Lattenpaar ungültig. Headereingabe prüfen!")
            If Schltab_Bedeckung_Text(sliste, e.bedeckung) = "" Then fliste.Add(e.apkz & " - " & e.epkz & ": Bedeckung ungültig. Headereingabe prüfen!")
            If Schltab_Wind_Text(sliste, e.wind) = "" Then fliste.Add(e.apkz & " - " & e.epkz & ": Wind ungültig. Headereingabe prüfen!")
            If Schltab_Lattenteilung_Text(sliste, e.la_teilung) = "" Then fliste.Add(e.apkz & " - " & e.epkz & ": Lattenteilung ungültig. Headereingabe prüfen!")
            If Schltab_Verkehr_Text(sliste, e.verkehr) = "" Then fliste.Add(e.apkz & " - " & e.epkz & ": Verkehr ungültig. Headereingabe prüfen!")
            If Schltab_Boden_Text(sliste, e.boden) = "" Then fliste.Add(e.apkz & " - " & e.epkz & ": Boden ungültig. Headereingabe prüfen!")
            If Schltab_Lattenstandpunkt_Text(sliste, e.la_stand) = "" Then fliste.Add(e.apkz & " - " & e.epkz & ": Lattenstandpunkt ungültig. Headereingabe prüfen!")
            If Schltab_Besonderheit_Text(sliste, e.sonder) = "" Then fliste.Add(e.apkz & " - " & e.epkz & ": Besonderheit ungültig. Headereingabe prüfen!")
            If Schltab_Messart_Text(sliste, e.messart) = "" Then fliste.Add(e.apkz & " - " & e.epkz & ": Messart ungültig. Headereingabe prüfen!")
            If Schltab_Lattenuntersatz_Text(sliste, e.la_unter) = "" Then fliste.Add(e.apkz & " - " & e.epkz & ": Lattenuntersatz ungültig. Headereingabe prüfen!")

            'Ablesedaten testen
            i = 0
            ' i is reset for each route and counts stations from 1, so "(3. Stand)" refers to the
            ' third station of that route.
            For Each a In e.stand
                i = i + 1
                If Not IsNumeric(a.zielweite) Then fliste.Add(e.apkz & " - " & e.epkz & ": Zielweite (" & i & ". Stand) ungültig. Headereingabe prüfen!")
                If Not IsNumeric(a.r1) Then fliste.Add(e.apkz & " - " & e.epkz & ": Ablesung R1 (" & i & ". Stand) ungültig. Headereingabe prüfen!")
                If Not IsNumeric(a.v1) Then fliste.Add(e.apkz & " - " & e.epkz & ": Ablesung V1 (" & i & ". Stand) ungültig. Headereingabe prüfen!")
                If Not IsNumeric(a.r2) Then fliste.Add(e.apkz & " - " & e.epkz & ": Ablesung R2 (" & i & ". Stand) ungültig. Headereingabe prüfen!")
                If Not IsNumeric(a.v2) Then fliste.Add(e.apkz & " - " & e.epkz & ": Ablesung V2 (" & i & ". Stand) ungültig. Headereingabe prüfen!")
            Next a

        Next e
        '________________________________________________________________
        '8er hat zu viele Verbindungen
        verbinder = New List(Of String)

        ' For each route whose start code has "8" as its 14th character, the distinct end points
        ' of all routes sharing that start code are collected. Start codes shorter than 14
        ' characters make Substring throw. With routes A-B, A-C, A-D, A-E and A-B, the count is 4,
        ' and the message is added once for each of the five routes starting at A.
        For Each e In dliste
            ' The list is cleared for every route so counts never carry over; for a start code
            ' without the 8 it stays empty and the check cannot fire.
            verbinder.Clear()

            If e.apkz.Substring(13, 1) = "8" Then
                For Each f In dliste
                    If e.apkz = f.apkz Then
                        ' The IndexOf test keeps duplicate end points from being counted twice.
                        If verbinder.IndexOf(f.epkz) < 0 Then verbinder.Add(f.epkz)
                    End If
                Next f
            End If

            If verbinder.Count > 3 Then fliste.Add(e.apkz & " - " & e.epkz & ": Der 8er Hilfspunkt in dieser Strecke hat zu viele Verbindungen = " & verbinder.Count)

        Next e
        '________________________________________________________________
        'Fehler gefunden
        If fliste.Count > 0 Then
            ' SaveListe runs only in the error branches, so a clean test returns 0 without writing
            ' errDatei and leaves fliste empty.
            fliste.Insert(0, "========================================================================================================================")
            fliste.Insert(0, "               " & schDatei & " (" & System.IO.File.GetLastWriteTime(schDatei).ToString & ")")
            fliste.Insert(0, "               " & datDatei & " (" & System.IO.File.GetLastWriteTime(datDatei).ToString & ")")
            fliste.Insert(0, "Zalvetix " & "(" & Versionen.Versionsnummer & ")" & " - Datentest")
            fliste.Insert(0, "========================================================================================================================")

            fliste.Add("========================================================================================================================")

            Call SaveListe(fliste, errDatei)
            Return -1

        Else
            Return 0

        End If

    End Function
#End Region 'Datentest

#Region "Linientest"
    ''' <summary>
    ''' Unlike TestDAT, fliste is not cleared here, so messages append to whatever the list holds;
    ''' after TestDAT returns 0 it is empty. Returns -1 and writes errDatei when any message exists,
    ''' otherwise 0.
    ''' </summary>
    Public Function TestLIN(errDatei As String, lindatei As String) As Integer
        'Rückgabewert: =  0 -> kein Fehler
        '              = -1 -> Fehler

        'Verlaufsliste
        Dim li As List(Of TVerlauf)
        Dim l As TVerlauf
        ' hst holds the marker string of the current entry and h0st the previous non-empty one;
        ' both persist across loop iterations, so the S rule below compares against an earlier
        ' entry.
        Dim hst As String = ""
        Dim h0st As String = ""
        Dim i As Integer = 0

        li = New List(Of TVerlauf)
        '________________________________________________________________
        If Not System.IO.File.Exists(lindatei) Then
            fliste.Add("Linienverlaufsdatei nicht gefunden. Abbruch.")

            ' On this early abort the header has only the title between separators, without the
            ' file path.
            fliste.Insert(0, "========================================================================================================================")
            fliste.Insert(0, "Zalvetix " & "(" & Versionen.Versionsnummer & ")" & " - Datentest")
            fliste.Insert(0, "========================================================================================================================")

            fliste.Add("========================================================================================================================")
            Call SaveListe(fliste, errDatei)
            Return -1

        End If
        '________________________________________________________________
        'Verlauf laden
        Call Verlauf_Load(fliste, lindatei, li)

        'Verlauf testen
        For Each l In li

            ' Entries without a point code are skipped entirely.
            If Not IsNothing(l.pkz) Then
                If l.pkz.Length <> 14 Then
                    ' An entry whose code is not 14 characters long is ignored when its text is
                    ' blank or starts with a space, "*" or "#". Otherwise it is reported, and the
                    ' remaining checks still run on it. OrElse keeps Substring from running on
                    ' blank text.
                    If l.text.Trim.Length < 1 OrElse l.text.Substring(0, 1) = " " OrElse l.text.Substring(0, 1) = "*" OrElse l.text.Substring(0, 1) = "#" Then
                        Continue For
                    Else
                        fliste.Add(l.pkz & ": " & "Das Punktkennzeichen ungültig.")

                    End If

                End If

                ' Each character of a non-empty marker must be 0, 1, 2, H, F or S, and each bad
                ' character adds its own message: "1X" gives one message and "1XY" gives two.
                If l.kennung.Trim.Length > 0 Then
                    h0st = hst
                    hst = l.kennung
                    For i = 0 To (hst.Length - 1)
                        If hst.Substring(i, 1) <> "0" And hst.Substring(i, 1) <> "1" And hst.Substring(i, 1) <> "2" And hst.Substring(i, 1) <> "H" And hst.Substring(i, 1) <> "F" And hst.Substring(i, 1) <> "S" Then
                            fliste.Add(l.pkz & "," & l.kennung & ": " & "Die An-/ Abschlußhöhenkennung beinhaltet einen falschen Eintrag.")

                        End If
                    Next i

                    ' And binds tighter than Or in VB, so this reads as any two of the digits 0,
                    ' 1, 2 together; "12H" is reported, while "1H" passes.
                    If hst.Contains("0") And hst.Contains("1") Or hst.Contains("0") And hst.Contains("2") Or hst.Contains("1") And hst.Contains("2") Then fliste.Add(l.pkz & "," & l.kennung & ": " & "Die An-/ Abschlußhöhenkennung beinhaltet einen falschen Eintrag.")
                    ' F and S exclude each other within one marker.
                    If hst.Contains("F") And hst.Contains("S") Then fliste.Add(l.pkz & "," & l.kennung & ": " & "Die An-/ Abschlußhöhenkennung beinhaltet einen falschen Eintrag.")
                    ' An S marker needs an F in the previous non-empty marker. h0st starts empty,
                    ' so an S on the first marked entry is always reported.
                    If hst.Contains("S") And Not h0st.Contains("F") Then fliste.Add(l.pkz & "," & hst & ": " & "Einem 7er Hilfpunkt muss zwingend ein 8er Hilfpunkt vorangehen.")

                End If

                'Vollpunktdatenzeile
                If l.art = "P" Then

                    ' The height may be empty, "*" or numeric. The operands are joined with And
                    ' and not guarded like the fields below, so a height of Nothing makes Length
                    ' throw.
                    If l.hoehe.Length > 0 And Not IsNumeric(l.hoehe) And l.hoehe <> "*" Then fliste.Add(l.pkz & ": " & "Die Höhe ist nicht nummerisch.")
                    ' In VB, comparing a String with Nothing treats Nothing as an empty string, so
                    ' both Nothing and "" skip this test and the ones below.
                    If l.jahr <> Nothing AndAlso (l.jahr.Length > 0 And Not IsNumeric(l.jahr)) Then fliste.Add(l.pkz & ": " & "Das Jahr der Höhe ist nicht nummerisch.")
                    ' A height status must be exactly three characters with the last two numeric,
                    ' and the first character is not checked: "A12" passes, while "A1x" and "12"
                    ' are reported.
                    If l.hst <> Nothing AndAlso l.hst.Length > 0 Then
                        If l.hst.Length <> 3 Then
                            fliste.Add(l.pkz & ": " & "Der Höhenstatus ist falsch.")
                        Else
                            If Not IsNumeric(l.hst.Substring(1, 2)) Then
                                fliste.Add(l.pkz & ": " & "Der Höhenstatus ist falsch.")
                            End If

                        End If

                    End If
                    ' Coordinates are optional, but when present they must be numeric.
                    If l.x <> Nothing AndAlso (l.x.Length > 0 And Not IsNumeric(l.x)) Then fliste.Add(l.pkz & ": " & "Der Rechtswert (Koordinate) ist falsch.")
                    If l.y <> Nothing AndAlso (l.y.Length > 0 And Not IsNumeric(l.y)) Then fliste.Add(l.pkz & ": " & "Der Hochwert (Koordinate) ist falsch.")
                    ' The position status follows the same three-character rule as the height
                    ' status.
                    If l.lst <> Nothing AndAlso l.lst.Length > 0 Then
                        If l.lst.Length <> 3 Then
                            fliste.Add(l.pkz & ": " & "Der Lagestatus ist falsch.")
                        Else
                            If Not IsNumeric(l.lst.Substring(1, 2)) Then fliste.Add(l.pkz & ": " & "Der Lagestatus ist falsch.")

                        End If

                    End If
                    ' The earliest and latest route dates are optional, but when present they must
                    ' parse as dates under IsDate.
                    If l.datum1 <> Nothing AndAlso l.datum1.Length > 0 Then
                        If Not IsDate(l.datum1) Then fliste.Add(l.pkz & ": " & "Das Messungsdatum der Strecken (frühester Zeitpunkt) ist falsch.")

                    End If
                    If l.datum2 <> Nothing AndAlso l.datum2.Length > 0 Then
                        If Not IsDate(l.datum2) Then fliste.Add(l.pkz & ": " & "Das Messungsdatum der Strecken (spätester Zeitpunkt) ist falsch.")

                    End If

                End If

            End If

        Next l
        '________________________________________________________________
        'Fehler gefunden
        If fliste.Count > 0 Then
            ' This header names only the line-course file, because TestLIN has no data or key
            ' file.
            fliste.Insert(0, "========================================================================================================================")
            fliste.Insert(0, "               " & lindatei & " (" & System.IO.File.GetLastWriteTime(lindatei).ToString & ")")
            fliste.Insert(0, "Zalvetix " & "(" & Versionen.Versionsnummer & ")" & " - Datentest")
            fliste.Insert(0, "========================================================================================================================")

            fliste.Add("========================================================================================================================")

            Call SaveListe(fliste, errDatei)
            Return -1
        Else
            Return 0
        End If

    End Function
#End Region 'Linientest

#Region "Headerdaten"

    ''' <summary>
    ''' Writes a header listing of the routes. Unlike the tests, the file is always saved: it
    ''' returns -1 when an input file is missing and 0 otherwise. The header lines are added before
    ''' the existence check, so the modification times are read even for a missing file. fliste is
    ''' not cleared, so the lines append to any earlier content.
    ''' </summary>
    Public Function Headerdaten(errDatei As String, datDatei As String, schDatei As String) As Integer
        '______________________________________
        'Kopfdaten
        fliste.Add("========================================================================================================================")
        fliste.Add("Zalvetix " & "(" & Versionen.Versionsnummer & ")" & " - Headerdatenliste")
        fliste.Add("               " & datDatei & " (" & System.IO.File.GetLastWriteTime(datDatei).ToString & ")")
        fliste.Add("               " & schDatei & " (" & System.IO.File.GetLastWriteTime(schDatei).ToString & ")")
        fliste.Add("========================================================================================================================")

        If Not System.IO.File.Exists(datDatei) Then
            fliste.Add("Datendatei nicht gefunden. Abbruch.")
            fliste.Add("========================================================================================================================")
            Call SaveListe(fliste, errDatei)
            Return -1

        ElseIf Not System.IO.File.Exists(schDatei) Then
            fliste.Add("Schlüsseldatei nicht gefunden. Abbruch.")
            fliste.Add("========================================================================================================================")
            Call SaveListe(fliste, errDatei)
            Return -1
        End If
        '____________________________________
        dliste.Clear()
        ' Load messages go into the same listing, because Strecken_Load receives fliste along with
        ' the freshly cleared dliste.
        Call Strecken_Load(fliste, datDatei, dliste)

        ' The listing of the loaded routes is built from dliste with the key table sliste and
        ' appended to fliste before the closing separator.
        Call Headerdatenliste(fliste, dliste, sliste)

        fliste.Add("========================================================================================================================")

        Call SaveListe(fliste, errDatei)
        Return 0

    End Function
#End Region ' Headerdaten

#End Region 'Methoden

End Class
