' Builds a printable line directory for a levelling run. It loads the measured sections and the
' line course, then walks the course point by point. Between each point and its predecessor it
' pairs the forward and backward section and appends formatted rows to the shared report list
' fliste: mean height difference, misclosure against tolerance and running height. Connection
' points with kennung 1 or 2 restart the running height from a reference value, and kennung 2 also
' opens and closes a loop whose misclosure is checked. After the walk it lists unused sections and
' appends totals per measurement kind and order, the mean kilometre error and the error shares
' gathered by StreckenVergleich, then writes everything to errDatei.
Imports System.Math
Imports System.IO

Partial Public Class FrmMain
    Inherits Form

#Region " Linienverzeichnis (numerisch) "

    ''' <summary>
    ''' Returns -1 when the data or key file is missing and 0 after a full run; in both cases the
    ''' report goes to errDatei. Here schDatei is only tested for existence and txtLand is only
    ''' printed, while intland and fGrS feed the tolerance routines and fGrS also caps the printed
    ''' Mg values. fliste is appended to and not cleared in this method, so any lines already in it
    ''' are saved too.
    ''' </summary>
    Public Function Linienverzeichnis(ByVal errDatei As String, ByVal datDatei As String, ByVal linDatei As String, ByVal schDatei As String, ByVal intland As Integer, ByVal txtLand As String, ByVal fGrS As Integer) As Integer

        Dim streckenliste As New List(Of TStrecke), verlaufliste As New List(Of TVerlauf)
        Dim belegteliste As New List(Of String)
        Dim kliste As New List(Of Integer)
        Dim gelieferteDatei As String = linDatei & ".g.txt"
        Dim verlauf As TVerlauf
        Dim strecke As TStrecke, strecke1 As TStrecke, strecke2 As TStrecke
        Dim sep() As Char = {";"c}
        Dim teile() As String
        ' pkz1 and pkz2 are the previous and current point of the course, so each point forms a
        ' section with its predecessor; pkz2alt keeps the point saved at an F kennung so that an S
        ' kennung can restore it.
        Dim pkz1 As String = "", pkz2 As String = "", pkz2alt As String = ""
        ' zähler becomes 1 at the first connection point (kennung 1 or 2) and is reset by a *
        ' record; rows are printed only while it is nonzero. hzähler is 1 while a running height
        ' is valid and drops to 0 when a point has no usable section pair, which hides the height
        ' column until the next connection point.
        Dim zähler As Integer = 0, hzähler As Integer = 0
        ' hoehe2alt holds the running height saved at an F kennung and restored at an S kennung.
        Dim hoehe As Double = 0, hoehe2alt As Double = 0
        ' hvzähler alternates on successive kennung 2 points: 0 means the next one opens a loop, 1
        ' means it closes the loop.
        Dim hvzähler As Integer = 0
        ' sshoehe is the start height of the open loop. slinie1 sums section lengths in metres and
        ' is reset only when a loop opens, so at the loop end it holds the loop length, passed in
        ' kilometres to ZulWiderspruchSchleife. sgef is the length of the current section.
        Dim sshoehe As Double = 0, slinie1 As Double = 0, sgef As Double = 0
        ' The section dh values are divided by 1000 to give metres; dhMittel is the signed mean
        ' from pkz1 to pkz2 and widerspruch the forward/backward misclosure in units of 0.1 mm.
        Dim hinmessung As Double = 0, rückmessung As Double = 0, diff As Double = 0, dhMittel As Double = 0, widerspruch As Double = 0
        ' intMG1 and intMG2 are set back to 9 for every accepted pair and then capped by fGrS with
        ' Min.
        Dim intMG1 As Integer = 9, intMG2 As Integer = 9, ergebnis As Integer = 0
        Dim grenzeMin As Double = 0, grenzeMax As Double = 0
        Dim überschlag As Boolean = False
        ' These counters are passed to StreckenVergleich for each complete pair and are read
        ' afterwards only in the statistics block.
        Dim summePaare As Integer = 0, summeHaelfte1 As Integer = 0, summeHaelfte2 As Integer = 0 'Fehlerhälften
        Dim summeDrittel1 As Integer = 0, summeDrittel2 As Integer = 0, summeDrittel3 As Integer = 0 'Fehlerdrittel
        Dim summeFehler As Integer = 0 'Grenzüberschreitungen
        Dim ok As Boolean = False
        Dim hinstreckenanzahl As Integer = 0, rueckstreckenanzahl As Integer = 0
        Dim suchstring As String = "", punktstring As String = ""
        Dim alleart As Integer, alleartliste As Double
        Dim wiederholungszähler As Integer, wiederholungssummeslinie As Double
        Dim neumessungszähler As Integer, neumessungssummeslinie As Double
        Dim überschlagzähler As Integer, überschlagsummeslinie As Double
        Dim kontrollzähler As Integer, kontrollsummeslinie As Double
        Dim sonstigezähler As Integer, sonstigesummeslinie As Double
        Dim nichtzähler As Integer, nichtsummeslinie As Double
        Dim summezähler As Integer, summeslinie As Double
        Dim streckenJeOrdnung() As Integer
        Dim kmfehler As Double, kmpaare As Integer
        Dim i As Integer
        Dim schleifenwiderspruch As Double

        ' Report header: the input files with their last write times, followed by the tolerance
        ' settings.
        fliste.Add(New String("=", 120))
        fliste.Add("Zalvetix (" & Versionen.Versionsnummer & ") - Linienverzeichnis")
        fliste.Add("               " & datDatei & " (" & System.IO.File.GetLastWriteTime(datDatei).ToString & ")")
        fliste.Add("               " & linDatei & " (" & System.IO.File.GetLastWriteTime(linDatei).ToString & ")")
        fliste.Add("               " & schDatei & " (" & System.IO.File.GetLastWriteTime(schDatei).ToString & ")")
        fliste.Add("               Fehlergrenze Ws = " & txtLand)
        fliste.Add("               Fehlergrenze Ss und Zh = " & fGrS & ". Ordnung")
        fliste.Add(New String("=", 120))

        'Daten da?
        If Not System.IO.File.Exists(datDatei) Then
            ' The header written above stays in fliste, so the abort message is saved together
            ' with the file names.
            fliste.Add("Datendatei nicht gefunden. Abbruch.")
            fliste.Add(New String("=", 120))
            Call SaveListe(fliste, errDatei)
            Return -1
        End If

        ' The key file is needed only for this existence test in this method.
        If Not System.IO.File.Exists(schDatei) Then
            fliste.Add("Schlüsseldatei nicht gefunden. Abbruch.")
            fliste.Add(New String("=", 120))
            Call SaveListe(fliste, errDatei)
            Return -1
        End If

        ' Strecken_Load fills streckenliste from datDatei and Verlauf_Load fills verlaufliste from
        ' linDatei; the rest of the method works only on these two lists.
        Call Strecken_Load(fliste, datDatei, streckenliste)
        Call Verlauf_Load(fliste, linDatei, verlaufliste)

        ' Headerdatenliste is given the loaded sections together with the class-level sliste
        ' before the certification block is appended.
        Call Headerdatenliste(fliste, streckenliste, sliste)

        ' Certification block with blank lines left for two signatures.
        fliste.Add(New String("-", 120))
        fliste.Add("Bescheinigung:")
        fliste.Add("Ich habe die örtliche und häusliche Bearbeitung durchgeführt.")
        fliste.Add("")
        fliste.Add("")
        fliste.Add("")
        fliste.Add("")
        fliste.Add(" . . . . . . . . . . . . . . . . . . . . . . . . . . . . . . . ")
        fliste.Add("(Name, Amts- oder Berufsbezeichnung, Datum)")
        fliste.Add("")
        fliste.Add("Ich bescheinige die Richtigkeit der Vermessungsschriften.")
        fliste.Add("")
        fliste.Add("")
        fliste.Add("")
        fliste.Add("")
        fliste.Add(" . . . . . . . . . . . . . . . . . . . . . . . . . . . . . . . ")
        fliste.Add("(Name, Amts- oder Berufsbezeichnung, Datum)")
        fliste.Add(New String("=", 120))

        ' Each course record is dispatched by its leading characters, and the first matching test
        ' wins. art ":" is skipped, "#-" gives a page break, text "#+" gives a page break plus
        ' column header, "*" resets the run state, a leading space copies the text verbatim, and
        ' only art "P" is processed as a point.
        For Each verlauf In verlaufliste

            'Aktion auswerten
            If verlauf.art.IndexOf(":") = 0 Then Continue For
            If verlauf.art.IndexOf("#-") = 0 Then
                fliste.Add(vbFormFeed)
                Continue For
            End If
            If verlauf.text.IndexOf("#+") = 0 Then
                fliste.Add(vbFormFeed)
                fliste.Add(New String("-", 120))
                fliste.Add("       PKZ        S   Hinmessung Rückmessung      Mittel  Mg    Ws   Min   Max      Höhe    Abw  Bezugs  HST            ")
                fliste.Add("                 [m]      dH [m]      dH [m]      dH [m]       <--- mm/10 --->      [m]    [mm]   Jahr                  ")
                fliste.Add(New String("-", 120))
                Continue For
            End If
            ' A * record starts a new line. Setting zähler to 0 hides rows until the next
            ' connection point, and clearing pkz2 means the first point's pair search runs with an
            ' empty pkz1.
            If verlauf.art.IndexOf("*") = 0 Then
                zähler = 0
                pkz1 = "" : pkz2 = "" : pkz2alt = ""
                hoehe = 0
                fliste.Add(vbFormFeed)
                fliste.Add(New String("-", 120))
                fliste.Add("       PKZ        S   Hinmessung Rückmessung      Mittel  Mg    Ws   Min   Max      Höhe    Abw  Bezugs  HST            ")
                fliste.Add("                 [m]      dH [m]      dH [m]      dH [m]       <--- mm/10 --->      [m]    [mm]   Jahr                  ")
                fliste.Add(New String("-", 120))
                Continue For
            End If
            If verlauf.art.IndexOf(" ") = 0 Then
                fliste.Add(verlauf.text)
                Continue For
            End If

            ' suchstring collects the section row and punktstring the point row; Right(Space(99) &
            ' value, n) right-aligns each value in a column n characters wide.
            If verlauf.art = "P" Then
                überschlag = False
                pkz1 = pkz2
                pkz2 = verlauf.pkz
                suchstring = Space(14)

                'Streckenpaarsuche
                punktstring = verlauf.pkz & "  --------------------------------------------------------------"
                ' StreckenPaarSuche returns the matching list indexes in kliste and the counts of
                ' forward and backward sections between pkz1 and pkz2.
                Call StreckenPaarSuche(streckenliste, pkz1, pkz2, kliste, hinstreckenanzahl, rueckstreckenanzahl)
                ' And binds tighter than Or, so only the counts 1/1, 1/0 and 0/1 are accepted;
                ' every other combination, including 0/0, goes to the Else branch.
                If hinstreckenanzahl = 1 And rueckstreckenanzahl = 1 Or hinstreckenanzahl = 1 And rueckstreckenanzahl = 0 Or hinstreckenanzahl = 0 And rueckstreckenanzahl = 1 Then
                    'Hin- und Rückmessung vorhanden oder unpaariges Streckenpaar

                    strecke1 = Nothing : strecke2 = Nothing
                    ' Writing the changed element back into the list keeps benutzt set, which the
                    ' statistics later use to tell used from unused sections.
                    If kliste.Count > 0 Then strecke1 = streckenliste.Item(kliste(0)) : strecke1.benutzt = True : streckenliste.Item(kliste(0)) = strecke1   'Hinstrecke
                    If kliste.Count > 1 Then strecke2 = streckenliste.Item(kliste(1)) : strecke2.benutzt = True : streckenliste.Item(kliste(1)) = strecke2  'Rückstrecke
                    intMG1 = 9 : intMG2 = 9

                    ' After the swap, a section that starts at pkz2 sits in strecke2. When a
                    ' single section is found and it starts at pkz2, strecke1 ends up Nothing and
                    ' the section moves to strecke2, which is where the 0/1 branch reads it.
                    If strecke1.apkz = pkz2 Then
                        'Tauschen (oder auch nicht)
                        strecke = strecke1
                        strecke1 = strecke2
                        strecke2 = strecke
                    End If

                    ' One-way forward measurement: the backward column is left blank and the Mg
                    ' column shows intMG2.
                    If hinstreckenanzahl = 1 And rueckstreckenanzahl = 0 Then
                        sgef = strecke1.weg
                        slinie1 = slinie1 + sgef
                        hinmessung = strecke1.dh / 1000
                        dhMittel = hinmessung
                        intMG1 = Min(fGrS, strecke1.genauigkeit)
                        intMG2 = Min(fGrS, strecke1.messart)
                        If strecke1.messart = 3 Then überschlag = True
                        suchstring = suchstring & Strings.Right(Space(99) & Format(sgef, "0"), 6)
                        suchstring = suchstring & Strings.Right(Space(99) & Format(hinmessung, "0.00000"), 12)
                        suchstring = suchstring & Space(12)
                        suchstring = suchstring & Strings.Right(Space(99) & Format(dhMittel, "0.00000"), 12)
                        suchstring = suchstring & Strings.Right(Space(99) & Format(intMG2, "0"), 4)
                    End If

                    ' A backward section runs from pkz2 to pkz1, so its height difference is
                    ' negated to get the mean. For example, a dh of -1234.5 gives rückmessung
                    ' -1.23450 and dhMittel 1.23450.
                    If hinstreckenanzahl = 0 And rueckstreckenanzahl = 1 Then
                        sgef = strecke2.weg
                        slinie1 = slinie1 + sgef
                        rückmessung = strecke2.dh / 1000
                        dhMittel = -rückmessung
                        intMG1 = Min(fGrS, strecke2.genauigkeit)
                        intMG2 = Min(fGrS, strecke2.messart)
                        If strecke2.messart = 3 Then überschlag = True
                        suchstring = suchstring & Strings.Right(Space(99) & Format(sgef, "0"), 6)
                        suchstring = suchstring & Space(12)
                        suchstring = suchstring & Strings.Right(Space(99) & Format(rückmessung, "0.00000"), 12)
                        suchstring = suchstring & Strings.Right(Space(99) & Format(dhMittel, "0.00000"), 12)
                        suchstring = suchstring & Strings.Right(Space(99) & Format(intMG2, "0"), 4)
                    End If

                    ' StreckenVergleich is called first and supplies ergebnis, grenzeMin and
                    ' grenzeMax; widerspruch is then recomputed here. Example: hinmessung 1.23456
                    ' and rückmessung -1.23440 give dhMittel (1.23456 + 1.23440) / 2 = 1.23448 and
                    ' widerspruch 0.00016 * 10000 = 1.6, which prints as 2.
                    If hinstreckenanzahl = 1 And rueckstreckenanzahl = 1 Then
                        ergebnis = StreckenVergleich(strecke1, strecke2, diff, sgef, intland, intMG1, widerspruch, grenzeMin, grenzeMax, ok, summePaare, summeHaelfte1, summeHaelfte2, summeDrittel1, summeDrittel2, summeDrittel3, summeFehler)
                        sgef = (strecke1.weg + strecke2.weg) / 2.0
                        slinie1 = slinie1 + sgef
                        hinmessung = strecke1.dh / 1000
                        rückmessung = strecke2.dh / 1000
                        dhMittel = (hinmessung - rückmessung) / 2.0
                        If strecke1.messart = 3 Then überschlag = True
                        If strecke2.messart = 3 Then überschlag = True
                        widerspruch = (hinmessung + rückmessung) * 10000.0
                        suchstring = suchstring & Strings.Right(Space(99) & Format(sgef, "0"), 6)
                        suchstring = suchstring & Strings.Right(Space(99) & Format(hinmessung, "0.00000"), 12)
                        suchstring = suchstring & Strings.Right(Space(99) & Format(rückmessung, "0.00000"), 12)
                        suchstring = suchstring & Strings.Right(Space(99) & Format(dhMittel, "0.00000"), 12)
                        suchstring = suchstring & Strings.Right(Space(99) & Format(intMG1, "0"), 4)
                        ' A misclosure of 1000 or more in magnitude (0.1 mm units) would not fit
                        ' the 6-character column, so *** is printed instead.
                        If Abs(widerspruch) < 1000 Then
                            suchstring = suchstring & Strings.Right(Space(99) & Format(widerspruch, "0"), 6)
                        Else
                            suchstring = suchstring & "   ***"
                        End If
                        ' Min, Max and the Ws check are printed only when ergebnis is 0.
                        If ergebnis = 0 Then
                            suchstring = suchstring & Strings.Right(Space(99) & Format(grenzeMin, "0"), 6)
                            suchstring = suchstring & Strings.Right(Space(99) & Format(grenzeMax, "0"), 6)
                            If widerspruch < grenzeMin Or widerspruch > grenzeMax Then suchstring = suchstring & Space(32) & "Fehler Ws"
                        End If
                    End If
                    ' The previous point is recorded with the running height before this section
                    ' is added, so a later connection point marked * can look up that height.
                    belegteliste.Add(pkz1 & ";" & hoehe)
                    ' hoehe is the running height in metres along the line.
                    hoehe = hoehe + dhMittel

                    ' Abw is in mm. A running height of 100.0042 m and a reference of 100000 give
                    ' (100.0042 - 100.000) * 1000 = 4.2, printed as 4. The year is left-padded
                    ' with zeros to four characters.
                    If hzähler = 1 Then
                        punktstring = punktstring & Strings.Right(Space(99) & Format(hoehe, "0.000"), 11)  'Mittel2
                        If Not IsNothing(verlauf.hoehe) AndAlso verlauf.hoehe.Trim.Length > 0 AndAlso verlauf.hoehe.Trim <> "*" Then
                            Dim abweichung As Double = (hoehe - CDbl(verlauf.hoehe) / 1000) * 1000
                            If Abs(abweichung) > 9999 Then
                                'Der fehler ist zu groß -> 'degressives Nivellement"
                                punktstring = punktstring & "   ***"
                            Else
                                punktstring = punktstring & Strings.Right(Space(99) & Format(abweichung, "0"), 6)
                            End If
                            punktstring = punktstring & "  (" & Strings.Right("0000" & verlauf.jahr, 4) & ")  " & verlauf.hst
                        End If
                    End If

                Else
                    ' Setting hzähler to 0 stops height output until a connection point sets a new
                    ' height. A 0/0 result adds no note to the row.
                    hzähler = 0
                    If (hinstreckenanzahl + rueckstreckenanzahl > 2) Or (hinstreckenanzahl > 1) Or (rueckstreckenanzahl > 1) Then
                        suchstring = suchstring & "  Zu viele Messungen"
                    End If
                End If

                ' " Überschlag" has 11 characters, exactly the span from index 67 to 77 that it
                ' overwrites, so the columns after it stay aligned. punktstring must be at least
                ' 78 characters long at this point.
                If überschlag Then
                    'Überschlagsmessung?

                    'Schlecht - "Überschlag" kann möglicherweise an '   ***' in der Spalte "Ws" erkannt werden!!!
                    punktstring = punktstring.Substring(0, 67) & " Überschlag" & punktstring.Substring(78, punktstring.Length - 78)

                    'Schlecht - falsch, da in der FehlerGrenzen-Unit nicht alle Fehlerordnungen aufgelistet sind!!!
                    Call ZulWiderspruchDh(intland, fGrS, sgef, grenzeMin, grenzeMax, ergebnis)

                    ' When no tolerance is defined (ergebnis not 0), the point is always marked
                    ' "Fehler Zh". A point without a reference height ("" or "*") is not checked.
                    If ergebnis = 0 Then
                        ' The reference height of the point is compared with the running height
                        ' against the band returned by ZulWiderspruchDh for the length sgef.
                        If Not IsNothing(verlauf.hoehe) AndAlso verlauf.hoehe.Trim.Length > 0 AndAlso verlauf.hoehe.Trim <> "*" Then
                            widerspruch = CDbl(verlauf.hoehe) - hoehe * 1000 + dhMittel
                            If widerspruch < grenzeMin Or widerspruch > grenzeMax Then
                                ' Padding and cutting to 110 characters makes the remark start at
                                ' column 110. Any remark set later is cut off and replaced the
                                ' same way.
                                punktstring = Strings.Left(punktstring & Space(120), 110)
                                punktstring = punktstring & "Fehler Zh"
                            End If
                        End If
                    Else
                        punktstring = Strings.Left(punktstring & Space(120), 110)
                        punktstring = punktstring & "Fehler Zh"
                    End If
                End If

                ' The section row comes first, then any control rows, then the point row.
                If zähler <> 0 Then
                    fliste.Add(suchstring)
                End If

                'Kontrollstreckensuche
                Call KontrollstreckenSuche(streckenliste, pkz1, pkz2, kliste)
                If kliste.Count > 0 Then
                    For i = 0 To kliste.Count - 1
                        strecke = streckenliste.Item(kliste(i))
                        strecke.benutzt = True : streckenliste.Item(kliste(i)) = strecke
                        If strecke.apkz = pkz1 And strecke.epkz = pkz2 Then
                            suchstring = Space(14)
                            suchstring = suchstring & Strings.Right(Space(99) & Format(strecke.weg, "0"), 6)
                            suchstring = suchstring & Strings.Right(Space(99) & Format(strecke.dh / 1000, "0.00000"), 12)
                            suchstring = suchstring & Space(76)
                            suchstring = suchstring & "  Kontrolle"
                            fliste.Add(suchstring)
                        End If
                        If strecke.epkz = pkz1 And strecke.apkz = pkz2 Then
                            suchstring = Space(14)
                            suchstring = suchstring & Strings.Right(Space(99) & Format(strecke.weg, "0"), 6)
                            suchstring = suchstring & Space(12)
                            suchstring = suchstring & Strings.Right(Space(99) & Format(strecke.dh / 1000, "0.00000"), 12)
                            suchstring = suchstring & Space(64)
                            suchstring = suchstring & "  Kontrolle"
                            fliste.Add(suchstring)
                        End If
                    Next
                End If

                ' Remarks come from kennung letters or from digits at fixed pkz positions: index
                ' 13 holding 8, 7 or 9 marks a foot, spur or helper point, and index 5 holding 1
                ' or 2 marks the left or right bank. Since each remark cuts the row to 110 first,
                ' only the last matching one shows: kennung F with a 1 at index 5 prints only
                ' "Ufer L", and an earlier "Fehler Zh" is lost the same way. pkz needs at least 14
                ' characters.
                If verlauf.kennung = "F" Or verlauf.pkz.Substring(13, 1) = "8" Then
                    punktstring = Strings.Left(punktstring & Space(120), 110)
                    punktstring = punktstring & "Fußpunkt"
                End If

                If verlauf.kennung = "S" Or verlauf.pkz.Substring(13, 1) = "7" Then
                    punktstring = Strings.Left(punktstring & Space(120), 110)
                    punktstring = punktstring & "Stichpunkt"
                End If

                If verlauf.kennung = "H" Or verlauf.pkz.Substring(13, 1) = "9" Then
                    punktstring = Strings.Left(punktstring & Space(120), 110)
                    punktstring = punktstring & "Hilfspunkt"
                End If

                If verlauf.kennung = "K" Then
                    punktstring = Strings.Left(punktstring & Space(120), 110)
                    punktstring = punktstring & "Kontrolle"
                End If

                If verlauf.pkz.Substring(5, 1) = "1" Then
                    punktstring = Strings.Left(punktstring & Space(120), 110)
                    punktstring = punktstring & "Ufer L"
                End If

                If verlauf.pkz.Substring(5, 1) = "2" Then
                    punktstring = Strings.Left(punktstring & Space(120), 110)
                    punktstring = punktstring & "Ufer R"
                End If

                If zähler <> 0 Then
                    fliste.Add(punktstring)
                End If

                ' Kennung 1 restarts the running height from the point's reference value,
                ' converted from mm to m; a blank value gives 0. With * the height is taken from
                ' belegteliste, and because the loop does not stop at the first match, the last
                ' entry for this pkz wins. This runs after the section row is printed, so the
                ' section into this point still used the old running height.
                If verlauf.kennung.IndexOf("1") >= 0 Then
                    zähler = 1
                    hzähler = 1 'Mittel2
                    hoehe = 0 'Mittel2
                    If verlauf.hoehe.Trim.Length > 0 Then
                        If verlauf.hoehe.Trim = "*" Then
                            'Schlecht - Höhe aus dem bestimmt worden Fichpunkt verwendet
                            For Each bel As String In belegteliste
                                teile = bel.Split(sep, StringSplitOptions.RemoveEmptyEntries)
                                If teile(0) = verlauf.pkz Then
                                    hoehe = CDbl(teile(1))
                                    verlauf.hoehe = (hoehe / 1000).ToString
                                End If
                            Next
                        Else
                            hoehe = CDbl(verlauf.hoehe) / 1000
                        End If
                    Else
                        hoehe = 0
                    End If
                    suchstring = verlauf.pkz
                    suchstring = suchstring & "  ------------------------------------------------- Anschlußhöhe"
                    suchstring = suchstring & Strings.Right(Space(99) & Format(hoehe, "0.000"), 11)
                    suchstring = suchstring & "        (" & Strings.Right("0000" & verlauf.jahr, 4)
                    suchstring = suchstring & ")  " & verlauf.hst
                    fliste.Add(suchstring)
                End If
                ' The first kennung 2 opens a loop like kennung 1 and also stores its start height
                ' and resets the loop length; the next kennung 2 closes it.
                If verlauf.kennung.IndexOf("2") >= 0 Then
                    zähler = 1
                    hzähler = 1 'Mittel2
                    If hvzähler = 0 Then
                        hoehe = 0 'Mittel2
                        If verlauf.hoehe.Trim.Length > 0 Then
                            If verlauf.hoehe.Trim = "*" Then
                                'Schlecht - Höhe aus dem bestimmt worden Fichpunkt verwendet
                                For Each bel As String In belegteliste
                                    teile = bel.Split(sep, StringSplitOptions.RemoveEmptyEntries)
                                    If teile(0) = verlauf.pkz Then
                                        hoehe = CDbl(teile(1))
                                        verlauf.hoehe = (hoehe / 1000).ToString
                                    End If
                                Next
                            Else
                                hoehe = CDbl(verlauf.hoehe) / 1000
                            End If
                        Else
                            hoehe = 0
                        End If
                        hvzähler = 1
                        slinie1 = 0
                        sshoehe = hoehe
                        suchstring = verlauf.pkz
                        suchstring = suchstring & "  --------------------------------- Schleifenbeginn Anschlußhöhe"
                        suchstring = suchstring & Strings.Right(Space(99) & Format(hoehe, "0.000"), 11)
                        suchstring = suchstring & "        (" & Strings.Right("0000" & verlauf.jahr, 4)
                        suchstring = suchstring & ")  " & verlauf.hst
                        fliste.Add(suchstring)
                    Else
                        ' hoehe is not reset when the loop closes, so it holds the height carried
                        ' around the loop and is compared with the start height sshoehe.
                        hvzähler = 0
                        suchstring = verlauf.pkz
                        suchstring = suchstring & "  ----------------------------------- Schleifenende Abschlußhöhe"
                        suchstring = suchstring & Strings.Right(Space(99) & Format(sshoehe, "0.000"), 11)
                        ' Loop misclosure in mm. A start of 100.000 m and an end of 100.0042 m
                        ' give schleifenwiderspruch = -4.2, printed negated as 4.2. Beyond 999 it prints
                        ' as ***.
                        schleifenwiderspruch = 1000.0 * (sshoehe - hoehe)
                        If Abs(schleifenwiderspruch) > 999 Then
                            suchstring = suchstring & "   ***"
                        Else
                            suchstring = suchstring & Strings.Right("            " & Format(-schleifenwiderspruch, "0.0"), 6)
                        End If
                        ' slinie1 is in metres and is passed in kilometres; ergebnis and the band
                        ' grenzeMin to grenzeMax come back from ZulWiderspruchSchleife.
                        Call ZulWiderspruchSchleife(intland, fGrS, slinie1 / 1000.0, grenzeMin, grenzeMax, ergebnis)
                        ' A negative ergebnis means no tolerance exists for this order. Only a text
                        ' line is printed then.
                        If ergebnis < 0 Then
                            fliste.Add(suchstring)
                            suchstring = Space(16) & "Zulässiger Schleifenwiderspruch " & fGrS & ". Ord. ist nicht definiert"
                            fliste.Add(suchstring)
                        Else
                            fliste.Add(suchstring)
                            suchstring = Space(16) & "Zulässiger Schleifenwiderspruch " & fGrS & ". Ord. "
                            suchstring = suchstring & Format(slinie1 / 1000.0, "0.0 Km ")
                            suchstring = suchstring & Format(grenzeMin, "0.0 bis ") & Format(grenzeMax, "0.0 mm")
                            fliste.Add(suchstring)
                        End If
                        ' The check uses schleifenwiderspruch as computed, not the negated value
                        ' that is printed. The remark replaces the last report line, which in both
                        ' branches is the tolerance text line.
                        If schleifenwiderspruch < grenzeMin Or schleifenwiderspruch > grenzeMax Then
                            suchstring = suchstring & Space(13) & "  Fehler Ss"
                            fliste(fliste.Count - 1) = suchstring
                        End If
                    End If
                End If

                ' An F point saves the current point and height, and a later S restores them. For
                ' a course A(F), B(S), C, the pair after the spur is A–C, starting from A's
                ' height.
                If verlauf.kennung.IndexOf("F") >= 0 Then
                    pkz2alt = pkz2
                    hoehe2alt = hoehe
                End If
                If verlauf.kennung.IndexOf("S") >= 0 Then
                    pkz2 = pkz2alt
                    hoehe = hoehe2alt
                End If

            End If
        Next

        ' Statistics over all loaded sections, split by whether the walk marked them used.
        fliste.Add(New String("-", 120))

        alleart = 0 : alleartliste = 0
        wiederholungszähler = 0 : wiederholungssummeslinie = 0
        neumessungszähler = 0 : neumessungssummeslinie = 0
        überschlagzähler = 0 : überschlagsummeslinie = 0
        kontrollzähler = 0 : kontrollsummeslinie = 0
        sonstigezähler = 0 : sonstigesummeslinie = 0
        nichtzähler = 0 : nichtsummeslinie = 0
        summezähler = 0 : summeslinie = 0
        ReDim streckenJeOrdnung(9)

        fliste.Add("Statistik:")
        fliste.Add("")
        fliste.Add("Nicht verwendete Strecke(n):")
        ' An unused section with richtung 9 is marked Abbruch. Used sections are grouped by
        ' messart as 1/6, 2/7, 3, 5/8 and 9; any other messart counts only in the total. alleart
        ' and summezähler count the same sections.
        For Each strecke In streckenliste
            If Not strecke.benutzt Then
                suchstring = strecke.apkz & "  " & strecke.epkz
                If strecke.richtung = 9 Then suchstring = suchstring & "  Abbruch"
                fliste.Add(suchstring)
                nichtzähler = nichtzähler + 1
                nichtsummeslinie = nichtsummeslinie + strecke.weg
            Else
                summezähler = summezähler + 1
                summeslinie = summeslinie + strecke.weg

                If strecke.messart = 1 Or strecke.messart = 6 Then
                    wiederholungszähler = wiederholungszähler + 1
                    wiederholungssummeslinie = wiederholungssummeslinie + strecke.weg
                End If
                If strecke.messart = 2 Or strecke.messart = 7 Then
                    neumessungszähler = neumessungszähler + 1
                    neumessungssummeslinie = neumessungssummeslinie + strecke.weg
                End If
                If strecke.messart = 3 Then
                    überschlagzähler = überschlagzähler + 1
                    überschlagsummeslinie = überschlagsummeslinie + strecke.weg
                End If
                If strecke.messart = 5 Or strecke.messart = 8 Then
                    kontrollzähler = kontrollzähler + 1
                    kontrollsummeslinie = kontrollsummeslinie + strecke.weg
                End If
                If strecke.messart = 9 Then
                    sonstigezähler = sonstigezähler + 1
                    sonstigesummeslinie = sonstigesummeslinie + strecke.weg
                End If

                alleart = alleart + 1
                alleartliste = alleartliste + strecke.weg
                ' streckenJeOrdnung has indexes 0 to 9 and is indexed by genauigkeit. Other values
                ' throw IndexOutOfRangeException.
                streckenJeOrdnung(strecke.genauigkeit) = streckenJeOrdnung(strecke.genauigkeit) + 1
            End If
        Next


        fliste.Add("")
        ' Lengths are summed in metres and divided by 1000 for the km column, so 12345 m prints as
        ' 12.345. A kind-specific line appears only when its count is positive.
        fliste.Add("Messung nach Linienverlauf..........:" & Strings.Right(Space(99) & Format(summeslinie / 1000.0, "0.000"), 8) & " eKm" & Strings.Right(Space(99) & Format(alleart, ""), 6) & " Strecken")
        If wiederholungszähler > 0 Then fliste.Add("- davon Wiederholungsmessungen......:" & Strings.Right(Space(99) & Format(wiederholungssummeslinie / 1000.0, "0.000"), 8) & " eKm" & Strings.Right(Space(99) & Format(wiederholungszähler, ""), 6) & " Strecken")
        If neumessungszähler > 0 Then fliste.Add("- davon Neumessungen................:" & Strings.Right(Space(99) & Format(neumessungssummeslinie / 1000.0, "0.000"), 8) & " eKm" & Strings.Right(Space(99) & Format(neumessungszähler, ""), 6) & " Strecken")
        If überschlagzähler > 0 Then fliste.Add("- davon Überschlagmessungen.........:" & Strings.Right(Space(99) & Format(überschlagsummeslinie / 1000.0, "0.000"), 8) & " eKm" & Strings.Right(Space(99) & Format(überschlagzähler, ""), 6) & " Strecken")
        If kontrollzähler > 0 Then fliste.Add("- davon Kontrollmessungen...........:" & Strings.Right(Space(99) & Format(kontrollsummeslinie / 1000.0, "0.000"), 8) & " eKm" & Strings.Right(Space(99) & Format(kontrollzähler, ""), 6) & " Strecken")
        If sonstigezähler > 0 Then fliste.Add("- davon Sonstige Messungen..........:" & Strings.Right(Space(99) & Format(sonstigesummeslinie / 1000.0, "0.000"), 8) & " eKm" & Strings.Right(Space(99) & Format(sonstigezähler, ""), 6) & " Strecken")
        If nichtzähler > 0 Then
            fliste.Add("Nicht verwendete Strecken...........:" & Strings.Right(Space(99) & Format(nichtsummeslinie / 1000.0, "0.000"), 8) & " eKm" & Strings.Right(Space(99) & Format(nichtzähler, ""), 6) & " Strecken")
        End If
        fliste.Add("")
        ' Only orders that actually occur among the used sections are printed.
        For i = 0 To 9
            If streckenJeOrdnung(i) > 0 Then
                fliste.Add("Messungen " & i & ". Ordnung................:" & Strings.Right(Space(99) & Format(streckenJeOrdnung(i), "0"), 8) & " Strecken")
            End If
        Next i
        fliste.Add("")

        'Mittlerer Kilometerfehler Ss
        kmfehler = 0 : kmpaare = 0 : Call Kilometerfehler(streckenliste, kmfehler, kmpaare)
        If kmpaare > 0 Then
            fliste.Add("Mittlerer Kilometerfehler Ss (mm/Km):" & Strings.Right(Space(99) & Format(kmfehler, "0.00"), 8) & " aus " & kmpaare & " Streckenpaar(en)")
        Else
            fliste.Add("Mittlerer Kilometerfehler Ss (mm/Km): Nicht berechenbar aus " & kmpaare & " Streckenpaar(en)")
        End If
        fliste.Add("")

        ' The shares are counted over summePaare, the pair total passed to StreckenVergleich
        ' alongside these counters.
        fliste.Add("Innerhalb der 1. Fehlerhälfte.......:" & Strings.Right(Space(99) & Format(summeHaelfte1, "0"), 8) & " Streckenpaar(e) =" & Strings.Right(Space(99) & Format(summeHaelfte1 / summePaare * 100, "0.0"), 5) & " %")
        fliste.Add("Innerhalb der 2. Fehlerhälfte.......:" & Strings.Right(Space(99) & Format(summeHaelfte2, "0"), 8) & " Streckenpaar(e) =" & Strings.Right(Space(99) & Format(summeHaelfte2 / summePaare * 100, "0.0"), 5) & " %")
        fliste.Add("")
        fliste.Add("Innerhalb der 1. Fehlerdrittel......:" & Strings.Right(Space(99) & Format(summeDrittel1, "0"), 8) & " Streckenpaar(e) =" & Strings.Right(Space(99) & Format(summeDrittel1 / summePaare * 100, "0.0"), 5) & " %")
        fliste.Add("Innerhalb der 2. Fehlerdrittel......:" & Strings.Right(Space(99) & Format(summeDrittel2, "0"), 8) & " Streckenpaar(e) =" & Strings.Right(Space(99) & Format(summeDrittel2 / summePaare * 100, "0.0"), 5) & " %")
        fliste.Add("Innerhalb der 3. Fehlerdrittel......:" & Strings.Right(Space(99) & Format(summeDrittel3, "0"), 8) & " Streckenpaar(e) =" & Strings.Right(Space(99) & Format(summeDrittel3 / summePaare * 100, "0.0"), 5) & " %")
        fliste.Add("")
        ' Each share is count / summePaare * 100 with one decimal, so 3 exceedances out of 60
        ' pairs print as 5.0 %.
        fliste.Add("Grenzwertüberschreitung(en).........:" & Strings.Right(Space(99) & Format(summeFehler, "0"), 8) & " Streckenpaar(e) =" & Strings.Right(Space(99) & Format(summeFehler / summePaare * 100, "0.0"), 5) & " %")

        ' Legend for the column abbreviations used in the rows above.
        fliste.Add(New String("-", 120))
        fliste.Add("Verwendete Abkürzungen:")
        fliste.Add("    Von: Anfangspunktnummer")
        fliste.Add("   Nach: Endpunktnummer")
        fliste.Add("     dH: Gemessener Höhenunterschied in Meter")
        fliste.Add("      S: Messweg in Meter")
        fliste.Add("     Mg: Messgenauigkeit (Fehlergrenze) verschlüsselt")
        fliste.Add("     Ws: Widerspruch zwischen Hin- und Rückmessung (mm/10)")
        fliste.Add("    Min: Minimal erlaubter Widerspruch Ws (mm/10)")
        fliste.Add("    Max: Maximal erlaubter Widerspruch Ws (mm/10)")
        fliste.Add("    Abw: Abweichung zur Bezugshöhe in mm")
        fliste.Add("    HST: Höhenstatus()")
        fliste.Add(New String("=", 120))

        ' The finished report, including header, rows and statistics, is written to errDatei
        ' before the success value 0 is returned.
        Call SaveListe(fliste, errDatei)

        Return 0

    End Function

#End Region

End Class
