' Builds a fixed-width text report of the raw measurement records in a data file, and writes a
' separate error file for records that lack a second run. Rohdatenliste adds everything to the
' form's fliste list in order: a header, then one group for each record of kl, then totals,
' statistics and a legend. Each group holds the record's pair runs, their comparison line and
' consistency messages, followed by any control and aborted runs for the same endpoints.
' Strecken_Load has to fill kl first. After that, each search call returns a count and leaves the
' matching positions in kli, and StreckenVergleich builds up the pair statistics printed at the
' end.
Option Explicit On

Imports System.IO
Partial Public Class FrmMain
    Inherits Form



#Region "Listen"

    ''' <summary>
    ''' Returns -1 when the data or key file is missing and 0 after a full run. intland is only
    ''' passed on to StreckenVergleich, and txtLand is only printed in the header. fliste is added
    ''' to but not cleared here, so SaveListe writes whatever it already held plus this report.
    ''' </summary>
    Function Rohdatenliste(ByVal errDatei As String, ByVal ergDatei As String, ByVal datDatei As String, ByVal schDatei As String, ByVal intland As Integer, ByVal txtLand As String) As Integer

        Dim kl As New List(Of TStrecke)
        Dim txt As String = ""
        ' Collects only the "2. Messung fehlt" lines. It is written to errDatei only when it is
        ' non-empty, so a run with no such lines doesn't write that file at the end.
        Dim fehlerliste As New List(Of String)
        ' Shared index list: each search call fills it with positions in kl, and every print loop
        ' reads it right after the call that filled it.
        Dim kli As New List(Of Integer)
        Dim anzahlStrecken As Integer
        ' kz records that the current group printed any row and so needs a closing rule. kza makes
        ' sure only one blank line comes before the control and aborted rows of a group.
        Dim kz As Boolean, kza As Boolean
        Dim fgr As Integer
        Dim ttemp As Integer
        Dim diff As Double
        Dim weg As Double
        Dim summePaare As Integer
        Dim wsMax As Double
        Dim ws As Double
        Dim wsMin As Double
        Dim ok As Boolean
        Dim nr1 As Integer, nr2 As Integer, nrd As Integer
        Dim e As TStrecke, e1 As TStrecke, e2 As TStrecke
        Dim gesamtstrecken As Double
        Dim ergebnis As Integer
        Dim summeHaelfte1 As Integer, summeHaelfte2 As Integer
        Dim summeDrittel1 As Integer, summeDrittel2 As Integer, summeDrittel3 As Integer
        Dim summeFehler As Integer

        fliste.Add("========================================================================================================================")
        fliste.Add("Zalvetix (" & Versionen.Versionsnummer & ") - Rohdatenzusammenstellung")
        fliste.Add("               " & datDatei & " (" & File.GetLastWriteTime(datDatei).ToString & ")")
        fliste.Add("               " & schDatei & " (" & File.GetLastWriteTime(schDatei).ToString & ")")
        fliste.Add("               Fehlergrenze Ws = " & txtLand)
        fliste.Add("========================================================================================================================")
        ' On a missing file, the header lines already added stay in fliste and are saved to
        ' errDatei, not to ergDatei.
        If File.Exists(datDatei) = False Then
            fliste.Add("Datendatei nicht gefunden. Abbruch.")
            fliste.Add("========================================================================================================================")
            SaveListe(fliste, errDatei)
            Return -1
        End If
        If File.Exists(schDatei) = False Then
            fliste.Add("Schlüsseldatei nicht gefunden. Abbruch.")
            fliste.Add("========================================================================================================================")
            SaveListe(fliste, errDatei)
            Return -1
        End If

        ' If kl stays empty, the loop is skipped and the report shows 0 Strecken, with every
        ' percentage taken over a zero summePaare.
        Strecken_Load(fliste, datDatei, kl)

        fliste.Add("       Von            Nach          dH       S  Mg    Ws   Min..Max    Datum   Zeit  A  °C Beob Inst Paar  Linie")
        fliste.Add("------------------------------------------------------------------------------------------------------------------------")
        nr1 = 0
        nr2 = 0
        nrd = 0
        kz = False
        kza = False
        fgr = 0
        ttemp = 0
        diff = 0.0
        weg = 0.0
        wsMax = 0.0
        wsMin = 0.0
        gesamtstrecken = 0
        ok = True
        summePaare = 0
        anzahlStrecken = 0
        summeHaelfte1 = 0
        summeHaelfte2 = 0
        summeDrittel1 = 0
        summeDrittel2 = 0
        summeDrittel3 = 0
        summeFehler = 0
        ws = 0.0
        ' anzahlStrecken and gesamtstrecken count every record in kl. For example, a weg of 850 m
        ' adds 0.850 eKm.
        For f = 0 To kl.Count - 1
            ' Both flags restart for each record, so each record of kl opens its own group.
            kz = False
            kza = False
            e1 = kl(f)
            e2 = New TStrecke()
            anzahlStrecken = anzahlStrecken + 1
            gesamtstrecken = gesamtstrecken + (e1.weg / 1000.0)
            ' nr1 is the number of pair runs found for this record's endpoints. nr2 and nrd,
            ' filled by the same call, are the per-direction counts that the messages below refer
            ' to.
            nr1 = StreckenPaarSuche(kl, e1.apkz, e1.epkz, kli, nr2, nrd)
            ' Each found run is printed and marked benutzt. Copying it out, setting the flag and
            ' storing it back puts the mark into the list element itself.
            For s = 0 To kli.Count - 1
                e = kl(kli(s))
                e.benutzt = True
                kl(kli(s)) = e
                txt = e.apkz & "  " & e.epkz
                ' dh is divided by 1000 and printed with five decimals. For example, dh = -12345
                ' gives "-12.34500", right-aligned in 11 characters. Strings.Right keeps only the
                ' rightmost characters, so a longer value loses its leading digits.
                txt = txt & Strings.Right("         " & Format(e.dh / 1000.0, "0.00000"), 11)
                txt = txt & Strings.Right("         " & e.weg.ToString, 5)
                txt = txt & Strings.Right("         " & e.genauigkeit.ToString, 4)
                ' Both branches add 19 characters, so the later columns stay aligned whether or
                ' not the label is shown.
                If e.messart = 3 Then
                    txt = txt & "     Überschlag    "
                Else
                    txt = txt & "                   "
                End If
                txt = txt & Space(1) & Strings.Right("        " & e.datumstr.ToString, 8)
                txt = txt & Space(1) & Strings.Right("        " & e.zeit.ToString, 4)
                txt = txt & Space(2) & Strings.Right("        " & e.messart.ToString, 1)
                ' Values above 50 stand for negative temperatures: 95 becomes -5 and 51 becomes
                ' -49. Values from 0 to 50 are printed as they are.
                If e.lu_temperatur > 50 Then
                    ttemp = e.lu_temperatur - 100
                Else
                    ttemp = e.lu_temperatur
                End If
                txt = txt & Space(1) & Strings.Right("        " & ttemp.ToString, 3)
                ' Codes are zero-padded to four digits, so 42 prints as 0042. A five-digit code
                ' keeps only its last four digits.
                txt = txt & Space(1) & Strings.Right("00000000" & e.beobachter.ToString, 4)
                txt = txt & Space(1) & Strings.Right("00000000" & e.instrument.ToString, 4)
                txt = txt & Space(1) & Strings.Right("00000000" & e.la_paar.ToString, 4)
                txt = txt & Space(1) & Strings.Right("        " & e.linie.ToString, 6)
                fliste.Add(txt)
                kz = True
            Next s
            ' Up to two runs in total and one per direction pass without a message. Each limit
            ' that is exceeded adds its own message.
            If nr1 > 2 Or nr2 > 1 Or nrd > 1 Then
                If nr1 > 2 Then
                    fliste.Add("Zu viel Messungen")
                End If
                If nr2 > 1 Then
                    fliste.Add("Zu viel Messungen von Punkt 1 nach Punkt 2")
                End If
                If nrd > 1 Then
                    fliste.Add("Zu viel Messungen von Punkt 2 nach Punkt 1")
                End If
            End If
            ' These checks use the genauigkeit of the outer record kl(f), not of the found runs.
            ' Codes 8 and 9 allow only one run. A single run with a code from 1 to 4 is reported
            ' as missing its second run, both in the report and in fehlerliste.
            If nr1 > 1 And (kl(f).genauigkeit = 8 Or kl(f).genauigkeit = 9) Then
                fliste.Add("Zu viele Einfachmessungen")
            End If
            If nr1 = 1 And kl(f).genauigkeit > 0 And kl(f).genauigkeit < 5 Then
                fliste.Add("2. Messung fehlt")
                fehlerliste.Add(kl(f).apkz & " -> " & kl(f).epkz & " 2. Messung fehlt")
            End If
            ' When runs were found, e1 and e2 become the first two of them, read after their
            ' benutzt mark was stored. Otherwise e1 stays kl(f) and e2 stays an empty TStrecke, so
            ' the later searches still have endpoints to use.
            If nr1 > 0 Then e1 = kl(kli(0))
            If nr1 > 1 Then e2 = kl(kli(1))
            ' Pairs are compared only with exactly one run in each direction. summePaare and the
            ' distribution counters change only through this call.
            If nr2 = 1 And nrd = 1 Then
                ergebnis = StreckenVergleich(e1, e2, diff, weg, intland, fgr, ws, wsMin, wsMax, ok, summePaare, summeHaelfte1, summeHaelfte2, summeDrittel1, summeDrittel2, summeDrittel3, summeFehler)
                ' Thirty spaces indent the comparison values past the point numbers, so that diff,
                ' weg, fgr and ws follow in the columns used by the run rows.
                txt = Space(30)
                txt = txt & Strings.Right("           " & Format(diff, "0.00000"), 11)
                txt = txt & Strings.Right("           " & Format(weg, "0"), 5)
                txt = txt & Strings.Right("           " & Format(fgr, "0"), 4)
                txt = txt & Strings.Right("           " & Format(ws, "0"), 6)
                ' Only result 0 prints the comparison values. For -1 and -2 no numeric line is
                ' written, and fgr 7 suppresses the message.
                Select Case ergebnis
                    ' wsMin and wsMax are added as the allowed range. The ok flag, set by
                    ' StreckenVergleich, decides whether the limit message follows. A result other
                    ' than 0, -1 or -2 prints nothing.
                    Case 0
                        txt = txt & Strings.Right("           " & Format(wsMin, "0"), 6)
                        txt = txt & Strings.Right("           " & Format(wsMax, "0"), 5)
                        fliste.Add(txt)
                        If ok = False Then
                            fliste.Add("Fehlergrenze überschritten")
                        End If
                    Case -1
                        If fgr <> 7 Then
                            fliste.Add("Fehlergrenze (Stelle) unbekannt")
                        End If
                    Case -2
                        If fgr <> 7 Then
                            fliste.Add("Fehlergrenze (Ordnung) unbekannt")
                        End If
                End Select
            End If
            ' nr1 still holds the pair count here, because it is only overwritten by the control
            ' search below. With exactly two runs, these checks compare them field by field.
            ' Messart 4 on either side is accepted against any other messart. Equal richtung
            ' values are reported, since a pair is expected to have one run in each direction.
            If nr1 = 2 Then
                If e1.genauigkeit <> e2.genauigkeit Then
                    fliste.Add("Fehlergrenze ungleich")
                End If
                If e1.linie <> e2.linie Then
                    fliste.Add("Liniennummer ungleich")
                End If
                If e1.messart <> e2.messart And e1.messart <> 4 And e2.messart <> 4 Then
                    fliste.Add("Messart ungleich")
                End If
                If e1.richtung = e2.richtung Then
                    fliste.Add("Messrichtung gleich")
                End If
            End If
            ' The search uses e1's endpoints, which after the assignment above are those of the
            ' first found run when there was one. These rows use the pair layout with the label
            ' "Kontrolle". The temperature is printed as stored, in two columns, without the
            ' above-50 conversion.
            nr1 = KontrollstreckenSuche(kl, e1.apkz, e1.epkz, kli)
            If nr1 > 0 Then
                ' The flag is set once per group, so when both control and aborted runs exist,
                ' only one blank line separates them from the pair rows.
                If kza = False Then
                    fliste.Add("")
                    kza = True
                End If
                For s = 0 To kli.Count - 1
                    e = kl(kli(s))
                    e.benutzt = True
                    kl(kli(s)) = e
                    txt = e.apkz & "  " & e.epkz
                    txt = txt & Strings.Right("         " & Format(e.dh / 1000.0, "0.00000"), 11)
                    txt = txt & Strings.Right("         " & e.weg.ToString, 5)
                    txt = txt & Strings.Right("         " & e.genauigkeit.ToString, 4)
                    txt = txt & "     Kontrolle     "
                    txt = txt & Space(1) & Strings.Right("        " & e.datumstr.ToString, 8)
                    txt = txt & Space(1) & Strings.Right("        " & e.zeit.ToString, 4)
                    txt = txt & Space(2) & Strings.Right("        " & e.messart.ToString, 1)
                    txt = txt & Space(2) & Strings.Right("        " & e.lu_temperatur.ToString, 2)
                    txt = txt & Space(1) & Strings.Right("00000000" & e.beobachter.ToString, 4)
                    txt = txt & Space(1) & Strings.Right("00000000" & e.instrument.ToString, 4)
                    txt = txt & Space(1) & Strings.Right("00000000" & e.la_paar.ToString, 4)
                    txt = txt & Space(1) & Strings.Right("        " & e.linie.ToString, 6)
                    fliste.Add(txt)
                    kz = True
                Next s
            End If
            ' Same layout as the control rows, labelled "Abbruch". These runs are also marked
            ' benutzt.
            nr1 = AbbruchstreckenSuche(kl, e1.apkz, e1.epkz, kli)
            If nr1 > 0 Then
                If kza = False Then
                    fliste.Add("")
                    kza = True
                End If
                For s = 0 To kli.Count - 1
                    e = kl(kli(s))
                    e.benutzt = True
                    kl(kli(s)) = e
                    txt = e.apkz & "  " & e.epkz
                    txt = txt & Strings.Right("         " & Format(e.dh / 1000.0, "0.00000"), 11)
                    txt = txt & Strings.Right("         " & e.weg.ToString, 5)
                    txt = txt & Strings.Right("         " & e.genauigkeit.ToString, 4)
                    txt = txt & "     Abbruch       "
                    txt = txt & Space(1) & Strings.Right("        " & e.datumstr.ToString, 8)
                    txt = txt & Space(1) & Strings.Right("        " & e.zeit.ToString, 4)
                    txt = txt & Space(2) & Strings.Right("        " & e.messart.ToString, 1)
                    txt = txt & Space(2) & Strings.Right("        " & e.lu_temperatur.ToString, 2)
                    txt = txt & Space(1) & Strings.Right("00000000" & e.beobachter.ToString, 4)
                    txt = txt & Space(1) & Strings.Right("00000000" & e.instrument.ToString, 4)
                    txt = txt & Space(1) & Strings.Right("00000000" & e.la_paar.ToString, 4)
                    txt = txt & Space(1) & Strings.Right("        " & e.linie.ToString, 6)
                    fliste.Add(txt)
                    kz = True
                Next s
            End If
            ' A record with no pair, control or aborted runs adds no rule, so it leaves no trace
            ' in the list apart from the totals.
            If kz = True Then
                fliste.Add("------------------------------------------------------------------------------------------------------------------------")
            End If
        Next f
        ' Counting is per record, not per group, so a pair whose two runs are both in kl adds two
        ' Strecken.
        txt = Strings.Right("         " & Format(anzahlStrecken, "0"), 5) & " Strecken"
        txt = txt & " = " & Format(gesamtstrecken, "0.000") & " eKm"
        fliste.Add(txt)
        fliste.Add("")
        Dim mss As Double
        Dim mssn As Integer
        mss = 0.0
        mssn = 0
        ' Kilometerfehler gets the whole kl, including the benutzt marks set above. It reports the
        ' mean kilometre error in mss and the number of pairs used in mssn. The value is printed
        ' only when mssn is above zero.
        Kilometerfehler(kl, mss, mssn)
        If mssn > 0 Then
            ' Format "0.00" in five columns: for example, 1.234 shows as " 1.23".
            txt = Strings.Right("         " & Format(mss, "0.00"), 5)
            txt = txt & " Mittlerer Kilometerfehler Ss (mm/Km) aus " & mssn & " Streckenpaaren"
            fliste.Add(txt)
        Else
            txt = " Mittlerer Kilometerfehler Ss (mm/Km) aus " & mssn & " Streckenpaaren nicht berechnebar"
            fliste.Add(txt)
        End If
        fliste.Add("")
        ' The shares use summePaare as the base. For example, summeHaelfte1 = 3 with summePaare = 12
        ' gives 25.0 %. Because / is floating division, summePaare = 0 raises no exception and the
        ' percentage prints as NaN.
        txt = Strings.Right("         " & Format(summeHaelfte1, "0"), 5)
        txt = txt & " (" & Strings.Right("         " & Format(100 * summeHaelfte1 / summePaare, "0.0"), 5) & " %)"
        txt = txt & " Streckenpaar(e) innerhalb der 1. Fehlerhälfte"
        fliste.Add(txt)
        txt = Strings.Right("         " & Format(summeHaelfte2, "0"), 5)
        txt = txt & " (" & Strings.Right("         " & Format(100 * summeHaelfte2 / summePaare, "0.0"), 5) & " %)"
        txt = txt & " Streckenpaar(e) innerhalb der 2. Fehlerhälfte"
        fliste.Add(txt)
        fliste.Add("")
        txt = Strings.Right("         " & Format(summeDrittel1, "0"), 5)
        txt = txt & " (" & Strings.Right("         " & Format(100 * summeDrittel1 / summePaare, "0.0"), 5) & " %)"
        txt = txt & " Streckenpaar(e) innerhalb der 1. Fehlerdrittel"
        fliste.Add(txt)
        txt = Strings.Right("         " & Format(summeDrittel2, "0"), 5)
        txt = txt & " (" & Strings.Right("         " & Format(100 * summeDrittel2 / summePaare, "0.0"), 5) & " %)"
        txt = txt & " Streckenpaar(e) innerhalb der 2. Fehlerdrittel"
        fliste.Add(txt)
        txt = Strings.Right("         " & Format(summeDrittel3, "0"), 5)
        txt = txt & " (" & Strings.Right("         " & Format(100 * summeDrittel3 / summePaare, "0.0"), 5) & " %)"
        txt = txt & " Streckenpaar(e) innerhalb der 3. Fehlerdrittel"
        fliste.Add(txt)
        fliste.Add("")
        txt = Strings.Right("         " & Format(summeFehler, "0"), 5)
        txt = txt & " (" & Strings.Right("         " & Format(100 * summeFehler / summePaare, "0.0"), 5) & " %)"
        txt = txt & " Fehlergrenzwertüberschreitung(en)"
        fliste.Add(txt)
        fliste.Add("------------------------------------------------------------------------------------------------------------------------")
        fliste.Add("Verwendete Abkürzungen:")
        fliste.Add("    Von: Anfangspunktnummer()")
        fliste.Add("   Nach: Endpunktnummer()")
        fliste.Add("     dH: Gemessener Höhenunterschied in Meter")
        fliste.Add("      S: Messweg in Meter")
        fliste.Add("     Mg: Messgenauigkeit (Fehlergrenze) verschlüsselt")
        fliste.Add("     Ws: Widerspruch zwischen Hin- und Rückmessung (mm/10)")
        fliste.Add("    Min: Minimal erlaubter Widerspruch Ws (mm/10)")
        fliste.Add("    Max: Maximal erlaubter Widerspruch Ws (mm/10)")
        fliste.Add("  Datum: Tag der Messung")
        fliste.Add("   Zeit: Uhrzeit der Messung")
        fliste.Add("      A: Art der Messung")
        fliste.Add("     °C: Lufttemperatur in Grad Celsius (verschlüsselt)")
        fliste.Add("   Beob: Vermessungsstelle und Beobachter (verschlüsselt)")
        fliste.Add("   Inst: Instrumententyp und Nummer (verschlüsselt)")
        fliste.Add("   Paar: Lattenpaarnummer(verschlüsselt)")
        fliste.Add("  Linie: Nivellementliniennummer(verschlüsselt)")
        fliste.Add("     Ss: Mittlerer Kilometerfehler in mm/Km")
        fliste.Add("========================================================================================================================")
        ' The report is always saved to ergDatei, whatever messages it contains.
        SaveListe(fliste, ergDatei)
        If fehlerliste.Count > 0 Then
            ' Each Insert(0) puts its line first, so the three calls, made in reverse order, leave
            ' rule, title, rule at the top.
            fehlerliste.Insert(0, "========================================================================================================================")
            fehlerliste.Insert(0, "Zalvetix (" & Versionen.Versionsnummer & ") - Fehlerdatei")
            fehlerliste.Insert(0, "========================================================================================================================")
            SaveListe(fehlerliste, errDatei)
        End If
        ' Reached only after the full report has been saved.
        Return 0

    End Function

#End Region





End Class
