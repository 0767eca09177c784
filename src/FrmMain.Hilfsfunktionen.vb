' Helper members of the main form: lookups of fixed-column text and numbers in a TSchltab list,
' upkeep of the nine-entry recent-files list and its menu items, loading and releasing a Verfahren
' file, and analysis over lists of TStrecke. Verfahren_Set drives the recent-files path: it loads
' the file's settings, moves the path to the top of the shared verfahren list, writes the list
' back through Ini and rereads it so the menu items match. The segment searches return indices
' into the caller's dliste through a caller-owned kliste that each call clears first.
' StreckenVergleich adds to ByRef totals the caller keeps across calls, and Punktliste_Erstellen
' builds its output in the form's shared fliste field.
Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Scans sliste in order and returns the 32 characters from column 5 of the first section 16
    ''' entry with the given index, or an empty string when none matches; a matching text shorter
    ''' than 37 characters makes Substring throw ArgumentOutOfRangeException.
    ''' </summary>
    Function Schltab_Fehlergrenze_Text(ByVal sliste As List(Of TSchltab), ByVal index As Integer) As String
        '------------------------------------------------------------------------------------------------------------------------
        'Fehlergrenze
        '------------------------------------------------------------------------------------------------------------------------
        For Each sn In sliste
            If sn.abschnitt = 16 And sn.index = index Then
                Return sn.text.Substring(5, 32)
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Same first-match scan for section 17, returning 75 characters from column 5, so a matching
    ''' text must be at least 80 characters long.
    ''' </summary>
    Function Schltab_Messrichtung_Text(ByVal sliste As List(Of TSchltab), ByVal index As Integer) As String
        '------------------------------------------------------------------------------------------------------------------------
        'Messrichtung
        '------------------------------------------------------------------------------------------------------------------------
        For Each sn In sliste
            If sn.abschnitt = 17 And sn.index = index Then
                Return sn.text.Substring(5, 75)
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Same scan for section 18, returning 71 characters from column 5; the text needs at least 76
    ''' characters.
    ''' </summary>
    Function Schltab_Lattenstandpunkt_Text(ByVal sliste As List(Of TSchltab), ByVal index As Integer) As String
        '------------------------------------------------------------------------------------------------------------------------
        'Lattenstandpunkt
        '------------------------------------------------------------------------------------------------------------------------
        For Each sn In sliste
            If sn.abschnitt = 18 And sn.index = index Then
                Return sn.text.Substring(5, 71)
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Same scan for section 19, returning 75 characters from column 5; the text needs at least 80
    ''' characters.
    ''' </summary>
    Function Schltab_Bedeckung_Text(ByVal sliste As List(Of TSchltab), ByVal index As Integer) As String
        '------------------------------------------------------------------------------------------------------------------------
        'Bedeckung
        '------------------------------------------------------------------------------------------------------------------------
        For Each sn In sliste
            If sn.abschnitt = 19 And sn.index = index Then
                Return sn.text.Substring(5, 75)
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Reads the single sign character at column 5 of the first section 20 entry with this index,
    ''' so the text needs at least six characters.
    ''' </summary>
    Function Schltab_Lufttemperatur_50_Wert(ByVal sliste As List(Of TSchltab), ByVal index As Integer) As Integer
        '------------------------------------------------------------------------------------------------------------------------
        'Lufttemperatur_50 (-/+/0)
        '------------------------------------------------------------------------------------------------------------------------
        For Each sn In sliste
            If sn.abschnitt = 20 And sn.index = index Then
                ' "-" gives -1, "+" gives 1 and anything else 0.
                Return If(sn.text.Substring(5, 1) = "-", -1, If(sn.text.Substring(5, 1) = "+", 1, 0))
            End If
        Next
        ' Nothing converts to 0 for an Integer result, so callers cannot tell a missing entry from
        ' a sign that is neither "-" nor "+".
        Return Nothing
    End Function

    ''' <summary>
    ''' Takes the two characters at columns 7 and 8 of the same section 20 entry and converts them
    ''' implicitly to Integer, so "07" gives 7 and "-5" gives -5; non-numeric text raises
    ''' InvalidCastException, and a missing entry returns 0 just like a stored 0.
    ''' </summary>
    Function Schltab_Lufttemperatur_Min_Wert(ByVal sliste As List(Of TSchltab), ByVal index As Integer) As Integer
        '------------------------------------------------------------------------------------------------------------------------
        'Lufttemperatur_min
        '------------------------------------------------------------------------------------------------------------------------
        For Each sn In sliste
            If sn.abschnitt = 20 And sn.index = index Then
                Return sn.text.Substring(7, 2)
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Same conversion as the minimum, from columns 10 and 11, so the text needs at least 12
    ''' characters.
    ''' </summary>
    Function Schltab_Lufttemperatur_Max_Wert(ByVal sliste As List(Of TSchltab), ByVal index As Integer) As Integer
        '------------------------------------------------------------------------------------------------------------------------
        'Lufttemperatur_max
        '------------------------------------------------------------------------------------------------------------------------
        For Each sn In sliste
            If sn.abschnitt = 20 And sn.index = index Then
                Return sn.text.Substring(10, 2)
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Section 21 entries hold three fixed-width fields read by this and the next two functions: 20
    ''' characters from column 5, 8 from column 29 and 3 from column 39, so a line must be at least
    ''' 42 characters long for all three to succeed.
    ''' </summary>
    Function Schltab_Lattenteilung_Text(ByVal sliste As List(Of TSchltab), ByVal index As Integer) As String
        '------------------------------------------------------------------------------------------------------------------------
        'Lattenteilung
        '------------------------------------------------------------------------------------------------------------------------
        For Each sn In sliste
            If sn.abschnitt = 21 And sn.index = index Then
                Return sn.text.Substring(5, 20)
            End If
        Next
        Return ""
    End Function

    Function Schltab_Lattenteilung_Konstante_Text(ByVal sliste As List(Of TSchltab), ByVal index As Integer) As String
        '------------------------------------------------------------------------------------------------------------------------
        'Lattenteilung_Konstante
        '------------------------------------------------------------------------------------------------------------------------
        For Each sn In sliste
            If sn.abschnitt = 21 And sn.index = index Then
                Return sn.text.Substring(29, 8)
            End If
        Next
        Return ""
    End Function

    Function Schltab_Lattenteilung_Einheit_Text(ByVal sliste As List(Of TSchltab), ByVal index As Integer) As String
        '------------------------------------------------------------------------------------------------------------------------
        'Lattenteilung_Einheit
        '------------------------------------------------------------------------------------------------------------------------
        For Each sn In sliste
            If sn.abschnitt = 21 And sn.index = index Then
                Return sn.text.Substring(39, 3)
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Builds a 10-character key by dropping the characters at positions 4 and 6, so "ABCD-E-FGHIJ"
    ''' becomes "ABCDEFGHIJ"; input shorter than 12 characters throws ArgumentOutOfRangeException,
    ''' and anything after position 11 is ignored.
    ''' </summary>
    Private Function Pkz10(ByVal pkz As String) As String

        Return pkz.Substring(0, 4) & pkz.Substring(5, 1) & pkz.Substring(7, 5)

    End Function

    ''' <summary>
    ''' Replaces the whole content of datei with the items of fliste, one per line, encoded as
    ''' UTF-8, creating the file if it does not exist.
    ''' </summary>
    Private Sub SaveListe(ByVal fliste As List(Of String), ByVal datei As String)

        Dim encoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-8")
        'Schreiben
        System.IO.File.WriteAllLines(datei, fliste.ToArray(), encoding)

    End Sub

    '*****************************************************************************************************
    ' Inidatei 
    '*****************************************************************************************************
    Private Sub Verfahren_Read()
        '-------------------------------------------------------------------------------------------
        'Zalvetix.ini lesen 
        '-------------------------------------------------------------------------------------------
        verfahren.Clear()
        ' Each read adds one item whatever it returns, so after these nine calls the list holds
        ' exactly nine entries and indices 0 to 8 can be used below and in Verfahren_Shift and
        ' Verfahren_Save without a count check.
        verfahren.Add(Ini.Read("Recent Files", "1", "", ""))
        verfahren.Add(Ini.Read("Recent Files", "2", "", ""))
        verfahren.Add(Ini.Read("Recent Files", "3", "", ""))
        verfahren.Add(Ini.Read("Recent Files", "4", "", ""))
        verfahren.Add(Ini.Read("Recent Files", "5", "", ""))
        verfahren.Add(Ini.Read("Recent Files", "6", "", ""))
        verfahren.Add(Ini.Read("Recent Files", "7", "", ""))
        verfahren.Add(Ini.Read("Recent Files", "8", "", ""))
        verfahren.Add(Ini.Read("Recent Files", "9", "", ""))

        ' Every menu text is set, but visibility is only switched on, never off, and only for
        ' paths that exist as files; mVerfahren0 is shown together with the first entry.
        mVerfahren1.Text = verfahren(0)
        If IO.File.Exists(verfahren(0)) = True Then mVerfahren0.Visible = True
        If IO.File.Exists(verfahren(0)) = True Then mVerfahren1.Visible = True

        mVerfahren2.Text = verfahren(1)
        If IO.File.Exists(verfahren(1)) = True Then mVerfahren2.Visible = True

        mVerfahren3.Text = verfahren(2)
        If IO.File.Exists(verfahren(2)) = True Then mVerfahren3.Visible = True

        mVerfahren4.Text = verfahren(3)
        If IO.File.Exists(verfahren(3)) = True Then mVerfahren4.Visible = True

        mVerfahren5.Text = verfahren(4)
        If IO.File.Exists(verfahren(4)) = True Then mVerfahren5.Visible = True

        mVerfahren6.Text = verfahren(5)
        If IO.File.Exists(verfahren(5)) = True Then mVerfahren6.Visible = True

        mVerfahren7.Text = verfahren(6)
        If IO.File.Exists(verfahren(6)) = True Then mVerfahren7.Visible = True

        mVerfahren8.Text = verfahren(7)
        If IO.File.Exists(verfahren(7)) = True Then mVerfahren8.Visible = True

        mVerfahren9.Text = verfahren(8)
        If IO.File.Exists(verfahren(8)) = True Then mVerfahren9.Visible = True

    End Sub

    ''' <summary>
    ''' Writes verfahren(0) to verfahren(8) under keys "1" to "9"; the list must hold at least nine
    ''' entries, as Verfahren_Read leaves it, or the indexing throws.
    ''' </summary>
    Private Sub Verfahren_Save()
        '-------------------------------------------------------------------------------------------
        'zalvetix.ini schreiben 
        '-------------------------------------------------------------------------------------------
        Dim i As Integer = 0

        For i = 0 To 8
            ' Entries whose file no longer exists are written empty, so no stale value stays.
            Ini.Write("Recent Files", i + 1, If(IO.File.Exists(verfahren(i)), verfahren(i), ""), "")
        Next i

    End Sub

    Private Sub Verfahren_Shift(ByVal n As Integer, ByVal datei As String)
        '-------------------------------------------------------------------------------------------
        'Verfahren nach oben rücken 
        '-------------------------------------------------------------------------------------------
        verfahren.Remove(datei)
        verfahren.Insert(0, datei)
        If verfahren.Count > 9 Then verfahren.RemoveAt(9)

        ' Only the texts are refreshed here; visibility is left to Verfahren_Read, which
        ' Verfahren_Set calls afterwards.
        mVerfahren1.Text = verfahren(0)
        mVerfahren2.Text = verfahren(1)
        mVerfahren3.Text = verfahren(2)
        mVerfahren4.Text = verfahren(3)
        mVerfahren5.Text = verfahren(4)
        mVerfahren6.Text = verfahren(5)
        mVerfahren7.Text = verfahren(6)
        mVerfahren8.Text = verfahren(7)
        mVerfahren9.Text = verfahren(8)
    End Sub

    Private Sub Verfahren_Set(ByVal datei As String)
        '-------------------------------------------------------------------------------------------
        'Verfahrensdatei festlegen und einlesen  
        '-------------------------------------------------------------------------------------------
        If IO.File.Exists(datei) = True Then
            ' Order matters: the settings are loaded first, then the path is moved up and Save
            ' persists the list, and Read must come after Save because it clears verfahren and
            ' rebuilds it from the ini, which also refreshes menu visibility.
            VerfahrenInidatei = datei
            Verfahren_Ein(datei)
            Verfahren_Shift(1, datei)
            Verfahren_Save()
            Verfahren_Read()
        Else
            ' For a missing file nothing changes: VerfahrenInidatei, the form fields and the
            ' recent list keep their previous values.
            MessageBox.Show("Verfahrensdatei nicht gefunden. Abbruch.")
        End If

    End Sub

    Private Sub Verfahren_Ein(ByVal datei As String)
        '-------------------------------------------------------------------------------------------
        ' *.ini Datei einlesen  
        '-------------------------------------------------------------------------------------------

        txtMessdatendatei.Text = Ini.Read("Zalvetix", "DAT", "", datei)
        txtLinienverlaufsdatei.Text = Ini.Read("Zalvetix", "LIN", "", datei)
        ' The working directory follows the data file's folder only when a data file path is set;
        ' otherwise txtVerzeichnis keeps its previous value.
        If txtMessdatendatei.Text <> "" Then txtVerzeichnis.Text = IO.Path.GetDirectoryName(txtMessdatendatei.Text)

        Try
            ' The stored FG string is converted implicitly to Integer; an empty or non-numeric
            ' value throws InvalidCastException and an index outside the list throws
            ' ArgumentOutOfRangeException, and both fall back to the first entry.
            cmbLand.SelectedIndex = Ini.Read("Zalvetix", "FG", "", datei)
        Catch ex As Exception
            cmbLand.SelectedIndex = 0
        End Try

        ' Loading a Verfahren unlocks the processing menus, file menus and toolbar buttons,
        ' whether or not the paths read above point to existing files.
        mBearbeitenUmsetzen.Enabled = True
        mBearbeitenTestTag.Enabled = True
        mBearbeitenTagesdatenAuswerten.Enabled = True
        mBearbeitenZuordnung.Enabled = True
        mBearbeitenTest.Enabled = True
        mBearbeitenTestLin.Enabled = True
        mBearbeitenRoh.Enabled = True
        mBearbeitenHae.Enabled = True
        mBearbeitenLvz.Enabled = True
        mBearbeitenWob.Enabled = True

        mDateiDat.Enabled = True
        mDateiLin.Enabled = True
        mDateiErr.Enabled = True
        mDateiTest.Enabled = True
        mDateiRoh.Enabled = True
        mDateiHae.Enabled = True
        mDateiLvz.Enabled = True
        mDateiWoc.Enabled = True
        mDateiPunktliste.Enabled = True

        ToolStripButton2.Enabled = True
        ToolStripButton8.Enabled = True
        ToolStripButton12.Enabled = True
        ToolStripButton3.Enabled = True
        ToolStripButton5.Enabled = True
        ToolStripButton6.Enabled = True
        ToolStripButton7.Enabled = True
        ToolStripButton9.Enabled = True
        ToolStripButton11.Enabled = True
        ToolStripButton13.Enabled = True
        ToolStripButton14.Enabled = True
        ToolStripButton15.Enabled = True

    End Sub

    ''' <summary>
    ''' Clears both path fields and disables part of what Verfahren_Ein enabled;
    ''' mBearbeitenUmsetzen, mBearbeitenTestTag, mBearbeitenTagesdatenAuswerten,
    ''' mBearbeitenZuordnung and ToolStripButton2, 3, 8, 12, 13, 14 and 15 stay enabled, and
    ''' txtVerzeichnis, cmbLand and VerfahrenInidatei are left as they are.
    ''' </summary>
    Private Sub Verfahren_Aus()
        '-------------------------------------------------------------------------------------------
        'Verfahren wieder freigeben  
        '-------------------------------------------------------------------------------------------
        txtMessdatendatei.Text = ""
        txtLinienverlaufsdatei.Text = ""

        mBearbeitenTest.Enabled = False
        mBearbeitenTestLin.Enabled = False
        mBearbeitenRoh.Enabled = False
        mBearbeitenHae.Enabled = False
        mBearbeitenLvz.Enabled = False
        mBearbeitenWob.Enabled = False

        mDateiDat.Enabled = False
        mDateiLin.Enabled = False
        mDateiErr.Enabled = False
        mDateiTest.Enabled = False
        mDateiRoh.Enabled = False
        mDateiHae.Enabled = False
        mDateiLvz.Enabled = False
        mDateiWoc.Enabled = False
        mDateiPunktliste.Enabled = False

        ToolStripButton5.Enabled = False
        ToolStripButton6.Enabled = False
        ToolStripButton7.Enabled = False
        ToolStripButton9.Enabled = False
        ToolStripButton11.Enabled = False

    End Sub

    ''' <summary>
    ''' Writes to errDatei either the distinct point keys of all segments in datDatei, returning 0,
    ''' or a framed message list, returning -1; fliste is cleared here and then filled by
    ''' Strecken_Load, so any message it holds afterwards counts as failure and suppresses the point
    ''' list.
    ''' </summary>
    Function Punktliste_Erstellen(ByVal errDatei As String, ByVal datDatei As String) As Integer
        '------------------------------------------------------------------------------------------------------------
        'Punktliste erstellen
        '------------------------------------------------------------------------------------------------------------
        Dim dliste As New List(Of TStrecke)
        Dim pliste As New List(Of String)
        Dim pn As String
        fliste.Clear()

        If IO.File.Exists(datDatei) = False Then
            fliste.Add("Datendatei nicht gefunden. Abbruch.")
            ' Insert(0, ...) puts each line in front of the previous one, so the header is added
            ' in reverse and the file reads: rule, title with Versionsnummer, data file line,
            ' rule, message, closing rule.
            fliste.Insert(0, "========================================================================================================================")
            fliste.Insert(0, "               " & datDatei & " (" & IO.File.GetLastWriteTime(datDatei).ToString & ")")
            fliste.Insert(0, "Zalvetix (" & Versionen.Versionsnummer & ") - Punktliste")
            fliste.Insert(0, "========================================================================================================================")
            fliste.Add("========================================================================================================================")
            Me.SaveListe(fliste, errDatei)
            Return -1
        End If

        ' Fills dliste with the segments of datDatei; whether it adds anything to fliste decides
        ' the outcome below.
        Strecken_Load(fliste, datDatei, dliste)

        'Punkte sammeln
        For Each st In dliste
            ' Both endpoints are reduced with Pkz10 and kept once each in first-seen order, so a
            ' point shared by several segments appears once; IndexOf scans the whole list, so the
            ' cost grows with the square of the number of points.
            pn = Pkz10(st.apkz)
            If pliste.IndexOf(pn) < 0 Then pliste.Add(pn)

            pn = Pkz10(st.epkz)
            If pliste.IndexOf(pn) < 0 Then pliste.Add(pn)

        Next

        ' Both outcomes write to the same errDatei path, so only the return value tells a message
        ' list from a point list.
        If fliste.Count > 0 Then
            fliste.Insert(0, "========================================================================================================================")
            fliste.Insert(0, "               " & datDatei & " (" & IO.File.GetLastWriteTime(datDatei).ToString & ")")
            fliste.Insert(0, "Zalvetix (" & Versionen.Versionsnummer & ") - Punktliste")
            fliste.Insert(0, "========================================================================================================================")
            fliste.Add("========================================================================================================================")
            Me.SaveListe(fliste, errDatei)
            Return -1
        Else
            ' On success the file holds one key per line and no header.
            Me.SaveListe(pliste, errDatei)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Collects into kliste the indices of unused segments between the two points, skipping
    ''' richtung 9 and messart 5 and 8; anz1 counts those running from apkz to epkz, anz2 those in
    ''' reverse, and the return value is their total. If apkz equals epkz a matching segment passes
    ''' both tests, is listed twice and counted in both.
    ''' </summary>
    Function StreckenPaarSuche(ByVal dliste As List(Of TStrecke), ByVal apkz As String, ByVal epkz As String, ByVal kliste As List(Of Integer), ByRef anz1 As Integer, ByRef anz2 As Integer) As Integer
        '-------------------------------------------------------------------------------------------
        'nach Strecke zwischen den Punkten suchen
        '-------------------------------------------------------------------------------------------
        Dim lstr As TStrecke
        Dim li1 As Integer = 0
        anz1 = 0
        anz2 = 0
        kliste.Clear()

        For li1 = 0 To dliste.Count - 1
            lstr = dliste(li1)
            If lstr.benutzt = False AndAlso lstr.richtung <> 9 AndAlso Not (lstr.messart = 5 Or lstr.messart = 8) Then
                'Gerade
                If lstr.apkz = apkz And lstr.epkz = epkz Then
                    kliste.Add(li1)
                    anz1 += 1
                End If
                'verstürzt
                If lstr.apkz = epkz And lstr.epkz = apkz Then
                    kliste.Add(li1)
                    anz2 += 1
                End If
            End If
        Next
        Return kliste.Count
    End Function

    ''' <summary>
    ''' Counterpart for messart 5 or 8 only, in either direction; And binds tighter than Or, so the
    ''' test reads forward match Or reverse match and each index is added at most once, with no
    ''' direction split returned.
    ''' </summary>
    Function KontrollstreckenSuche(ByVal dliste As List(Of TStrecke), ByVal apkz As String, ByVal epkz As String, ByVal kliste As List(Of Integer)) As Integer
        '-------------------------------------------------------------------------------------------
        'nach Strecke zwischen den Punkten suchen
        '-------------------------------------------------------------------------------------------
        Dim lstr As TStrecke
        Dim li1 As Integer = 0
        kliste.Clear()

        For li1 = 0 To dliste.Count - 1
            lstr = dliste(li1)
            If lstr.benutzt = False AndAlso lstr.richtung <> 9 Then
                If lstr.messart = 5 Or lstr.messart = 8 Then
                    If lstr.apkz = apkz And lstr.epkz = epkz Or lstr.apkz = epkz And lstr.epkz = apkz Then
                        kliste.Add(li1)
                    End If
                End If
            End If
        Next
        Return kliste.Count

    End Function

    ''' <summary>
    ''' Finds unused segments with richtung 9 between the points in either direction, whatever their
    ''' messart; StreckenPaarSuche and KontrollstreckenSuche never return these segments.
    ''' </summary>
    Function AbbruchstreckenSuche(ByVal dliste As List(Of TStrecke), ByVal apkz As String, ByVal epkz As String, ByVal kliste As List(Of Integer)) As Integer
        '-------------------------------------------------------------------------------------------
        'nach Strecke zwischen den Punkten suchen
        '-------------------------------------------------------------------------------------------
        Dim lstr As TStrecke
        Dim li1 As Integer = 0
        kliste.Clear()

        For li1 = 0 To dliste.Count - 1
            lstr = dliste(li1)
            If lstr.benutzt = False AndAlso lstr.richtung = 9 Then
                If lstr.apkz = apkz And lstr.epkz = epkz Or lstr.apkz = epkz And lstr.epkz = apkz Then
                    kliste.Add(li1)
                End If
            End If
        Next
        Return kliste.Count
    End Function

    ''' <summary>
    ''' Checks the summed height difference of two segments against the allowed range from
    ''' ZulWiderspruchStrecke and adds to the ByRef totals, which are never reset here; it returns
    ''' that call's status r, and when r is not 0 min and max stay unscaled, ok stays True and no
    ''' total changes.
    ''' </summary>
    Function StreckenVergleich(ByVal str1 As TStrecke, ByVal str2 As TStrecke, ByRef diff As Double, ByRef weg As Double, ByVal land As Integer, ByRef fgr As Integer, ByRef ws As Double, ByRef min As Double, ByRef max As Double, ByRef ok As Boolean, ByRef summePaare As Integer, ByRef summeHaelfte1 As Integer, ByRef summeHaelfte2 As Integer, ByRef summeDrittel1 As Integer, ByRef summeDrittel2 As Integer, ByRef summeDrittel3 As Integer, ByRef summeFehler As Integer) As Integer
        Dim r As Integer = 0
        Dim mitte As Double = 0
        Dim viertelbreite As Double = 0
        Dim drittel As Double = 0

        ws = 0
        min = 0
        max = 0
        ok = True
        fgr = 9

        ' fgr becomes the smaller genauigkeit of the two and never exceeds 9; for example 9, 3 and
        ' 5 give 3.
        fgr = Math.Min(fgr, str1.genauigkeit)
        fgr = Math.Min(fgr, str2.genauigkeit)

        ' ws is the sum of both dh values times 10, matching min and max once they are multiplied
        ' by 10 below; diff is the same sum divided by 1000, and weg, the mean of both weg values,
        ' is passed on divided by 1000.
        ws = (str1.dh + str2.dh) * 10
        diff = ws / 10000
        weg = (str1.weg + str2.weg) / 2

        ZulWiderspruchStrecke(land, fgr, weg / 1000, min, max, r)

        If r = 0 Then
            min = min * 10
            max = max * 10

            ' Pairs where either segment has richtung 9 or messart 0, 3, 4, 5, 8 or 9 leave every
            ' total unchanged and ok True, although ws, diff, weg, min and max are already set.
            If str1.richtung = 9 Then Return r

            If str1.messart = 0 Or str1.messart = 3 Or str1.messart = 4 Or str1.messart = 5 Or str1.messart = 8 Or str1.messart = 9 Then
                Return r
            End If

            If str2.richtung = 9 Then Return r

            If str2.messart = 0 Or str2.messart = 3 Or str2.messart = 4 Or str2.messart = 5 Or str2.messart = 8 Or str2.messart = 9 Then
                Return r
            End If

            ' Each pair that gets this far counts once in summePaare and in exactly one of
            ' summeFehler, summeHaelfte1 or summeHaelfte2; a pair that does not fail also counts
            ' in one of the three summeDrittel counters.
            summePaare += 1

            ' The bounds themselves count as failures: ws equal to min or max sets ok to False.
            If ws <= min Or ws >= max Then
                ok = False
                summeFehler += 1
            Else
                ' With min -30 and max 30, mitte is 0, viertelbreite 15 and drittel 10: ws 12
                ' lands in the inner half and the second third band, ws 25 in the outer half and
                ' the outer third band, and ws 30 fails.
                mitte = (min + max) / 2
                viertelbreite = Math.Abs((max - min) / 4)
                If ws > mitte - viertelbreite And ws < mitte + viertelbreite Then
                    summeHaelfte1 += 1
                Else
                    summeHaelfte2 += 1
                End If
                ' drittel is a sixth of the width, so mitte ± drittel is the central third of the
                ' range, mitte ± 2·drittel the central two thirds and the rest the outer third;
                ' values exactly on a band edge go to the outer band because the tests are strict.
                drittel = Math.Abs((max - min) / 6)
                If ws > mitte - drittel And ws < mitte + drittel Then
                    summeDrittel1 += 1
                ElseIf ws > mitte - drittel * 2 And ws < mitte + drittel * 2 Then
                    summeDrittel2 += 1
                Else
                    summeDrittel3 += 1
                End If
            End If

        End If

        Return r


    End Function


    ''' <summary>
    ''' Computes ss from pairs of used segments measured in opposite directions between the same
    ''' points and returns in ns how many pairs went into it; segments that are unused, have
    ''' richtung 9 or have messart 3, 5 or 8 are skipped on both sides.
    ''' </summary>
    Sub Kilometerfehler(ByVal dliste As List(Of TStrecke), ByRef ss As Double, ByRef ns As Integer)
        Dim str1, str2 As TStrecke
        Dim li1, li2, li3, anz As Integer
        Dim hm, d As Double
        Dim n As Integer
        Dim summe As Double
        li3 = 0
        li2 = 0
        li1 = 0
        anz = 0
        hm = 0
        d = 0
        n = 0
        summe = 0
        ' The outer loop stops at the second-to-last entry because partners are only searched
        ' after li1, so each pair is found from its earlier segment.
        For li1 = 0 To dliste.Count - 2

            str1 = dliste(li1)
            If str1.richtung = 9 Then Continue For

            If str1.messart = 3 Or str1.messart = 5 Or str1.messart = 8 Then Continue For

            If str1.benutzt = False Then Continue For

            anz = 1
            For li2 = li1 + 1 To dliste.Count - 1

                str2 = dliste(li2)

                If str2.richtung = 9 Then Continue For

                If str2.messart = 3 Or str2.messart = 5 Or str2.messart = 8 Then Continue For

                If str2.benutzt = False Then Continue For

                ' anz starts at 1 for str1 and li3 keeps the last match; a pair enters the sum
                ' only when exactly one later reverse segment exists, so with two or more
                ' candidates str1 contributes nothing.
                If str1.apkz = str2.epkz And str1.epkz = str2.apkz Then
                    anz = anz + 1
                    li3 = li2
                End If
            Next li2

            If anz = 2 Then
                str2 = dliste(li3)
                hm = (str1.weg + str2.weg) / 2
                d = str1.dh + str2.dh
                n = n + 1
                ' The weight is 10 - 25·hm/1000 below 200 and 1000/hm from 200 up; both give 5 at
                ' hm 200. Example: d 0.002 and hm 500 add 2·2/0.5 = 8 to summe.
                If hm < 200 Then
                    summe = summe + d * 1000 * (d * 1000) * (-25 * (hm / 1000) + 10)
                Else
                    summe = summe + d * 1000 * (d * 1000) / (hm / 1000)
                End If
            End If
        Next li1
        ' With that single pair, ss = sqrt(8/1/4)/1000 ≈ 0.00141; when no pair qualifies,
        ' including an empty list, n is 0, the Double division 0/0 gives NaN and ss is NaN.
        ss = Math.Sqrt(summe / n / 4) / 1000
        ns = n
    End Sub

End Class
