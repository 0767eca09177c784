' Builds a weekly text report from a measurement data file, and handles the main form's menu,
' toolbar and file-selection events. Wochenbericht loads the Strecken and sorts them by date. It
' writes header lines for work numbers, observers and lines, then walks the list once, letting
' Wochenbericht_Tag_Next and Wochenbericht_Woche_Ende/Next print and zero the day and week
' accumulators it passes ByRef, before appending grand totals. All report text goes into fliste,
' which is not local to these methods, and SaveListe writes it to the given error file on every
' exit path. The handlers derive output file names from the chosen data file and run TestDAT or
' TestLIN first, opening the error file when that does not return 0; the TestDAT-based handlers
' then call Schltab_Kill.
Partial Public Class FrmMain
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Returns -1 when either input file is missing or the data file yields no Strecke, otherwise 0;
  ''' in each case the lines gathered so far are saved to errDatei. Lines are appended to fliste
  ''' without clearing it first, so anything already in fliste is saved as well.
  ''' </summary>
  Public Function Wochenbericht(errDatei As String, datDatei As String, schDatei As String) As Integer
    Dim arliste As New List(Of TStrecke)            '! Liste der Strecken
    Dim arbliste As New List(Of String)             '! Liste der Arbeiten, Beobachter und Linien

    ' Reused as the For Each variable of several loops; after the main loop it holds the last
    ' Strecke, which the final Wochenbericht_Tag_Next call receives.
    Dim str As New TStrecke                         '! aktuelle Strecke
    Dim partner As New TStrecke
    Dim s As String                                 '! aktuelle Zeile
    Dim beobachter As String
    Dim stelle As String
    Dim akt As Integer

    Dim mittelweg As Double
    Dim z As Double

    Dim druckBeob As Boolean = False                '! Flag für das Ausdrucken des Beobachters

    ' Sentinels: the min/max updates at the end of the main loop replace them with the first
    ' Strecke's temperature and cloud cover.
    Dim tempMin As Integer = 99
    Dim tempMax As Integer = -99
    Dim bedeMin As Integer = 10
    Dim bedeMax As Integer = 0

    ' The day and week sets are passed ByRef to the flush helpers, which print and zero them; the
    ' total set is only printed once, after the loop.
    Dim summeTagStr As Integer = 0
    Dim summeTagAnz As Integer = 0
    Dim summeTagWeg As Double = 0.0
    Dim summeTagAbbruch As Integer = 0
    Dim summeTagSSanz As Integer = 0
    Dim summeTagSSdiff As Double = 0.0

    Dim summeWocheStr As Integer = 0
    Dim summeWocheAnz As Integer = 0
    Dim summeWocheWeg As Double = 0.0
    Dim summeWocheAbbruch As Integer = 0
    Dim summeWocheSSanz As Integer = 0
    Dim summeWocheSSdiff As Double = 0.0

    Dim summeGesamtStr As Integer = 0
    Dim summeGesamtAnz As Integer = 0
    Dim summeGesamtWeg As Double = 0.0
    Dim summeGesamtAbbruch As Integer = 0

    fliste.Add("========================================================================================================================")
    fliste.Add("Zalvetix (" & Versionen.Versionsnummer & ") - Wochenbericht")
    fliste.Add("               " & datDatei & " (" & System.IO.File.GetLastWriteTime(datDatei).ToString() & ")")
    fliste.Add("               " & schDatei & " (" & System.IO.File.GetLastWriteTime(schDatei).ToString() & ")")
    fliste.Add("========================================================================================================================")

    Dim lastWoche As Integer
    Dim aktDatum, aktTag As String
    Dim kmFehler As Double
    Dim kmPaare As Integer

    ' The existence checks come after the header lines, so even an aborted report names both
    ' files.
    If Not System.IO.File.Exists(datDatei) Then
      fliste.Add("Datendatei nicht gefunden. Abbruch.")
      fliste.Add("========================================================================================================================")
      SaveListe(fliste, errDatei)
      Return -1
    End If
    If Not System.IO.File.Exists(schDatei) Then
      fliste.Add("Schlüsseldatei nicht gefunden. Abbruch.")
      fliste.Add("========================================================================================================================")
      SaveListe(fliste, errDatei)
      Return -1
    End If

    ' Strecken_Load fills arliste from datDatei and receives fliste as well.
    Strecken_Load(fliste, datDatei, arliste)
    ' OrderBy is a stable sort, so Strecken with equal datum keep their load order; the grouping
    ' below relies on this order because any change in datumstr or woche triggers a flush.
    arliste = arliste.OrderBy(Function(strecke) strecke.datum).ToList()

    ' The label is 31 characters wide; continuation lines start with Space(31) so their entries
    ' line up under the first one.
    s = "Arbeitsnummer(n):              "               '! Arbeitsnummer
    arbliste.Clear()
    For Each str In arliste
      If arbliste.IndexOf(str.arbeit) < 0 Then arbliste.Add(str.arbeit)
    Next
    arbliste.Sort()

    For Each arbeit As String In arbliste
      ' The length is tested before appending, so a line is broken only once it already exceeds
      ' 112 characters, and the last entry may push it past that; each entry is followed by two
      ' spaces.
      If s.Length > 112 Then
        fliste.Add(s)
        s = Space(31)
      End If
      s = s & arbeit & "  "
    Next
    fliste.Add(s)

    ' arbliste is reused for observer numbers as strings; IndexOf keeps each number once, and Sort
    ' orders them as text, so "10" sorts before "9".
    arbliste.Clear()                                '! Beobachter
    For Each str In arliste
      If arbliste.IndexOf(str.beobachter.ToString) < 0 Then arbliste.Add(str.beobachter.ToString)
    Next
    arbliste.Sort()

    druckBeob = True
    For Each nummer As String In arbliste
      beobachter = Schltab_Beobachter_Text(sliste, CInt(nummer)).Trim()
      stelle = Schltab_Beobachter_Stelle_Text(sliste, CInt(nummer)).Trim()
      akt = CInt(nummer)
      ' Only the first observer line carries the label; the flag is cleared after it and later
      ' lines get 31 spaces instead. The "0000" format pads, for example, 7 to "0007".
      If druckBeob Then
        fliste.Add("Beobachter:                    " & akt.ToString("0000") & " = " & beobachter & " (" & stelle & ")")
      Else
        fliste.Add("                               " & akt.ToString("0000") & " = " & beobachter & " (" & stelle & ")")
      End If
      druckBeob = False
    Next

    s = "Linien- /Schleifennummer(n):   "     '! Linien- /Schleifennummer(n)
    arbliste.Clear()
    For Each str In arliste
      If arbliste.IndexOf(str.linie) < 0 Then arbliste.Add(str.linie)
    Next
    arbliste.Sort()
    ' Same wrapping as the work numbers, with a threshold of 114 characters.
    For Each linie As String In arbliste
      If s.Length > 114 Then
        fliste.Add(s)
        s = Space(31)
      End If
      s = s & linie & "  "
    Next
    fliste.Add(s)

    fliste.Add("------------------------------------------------------------------------------------------------------------------------")

    ' Starting at 0 makes the first Strecke's week differ (unless its woche is 0), so a week
    ' header is printed first; the Woche_Ende call before it prints nothing because the week sums
    ' are still zero.
    lastWoche = 0

    ' A data file without any Strecke ends the report here.
    If arliste.Count = 0 Then
      fliste.Add("Keine Strecken in der Datendatei. Abbruch.")
      fliste.Add("========================================================================================================================")
      SaveListe(fliste, errDatei)
      Return -1
    End If
    ' Day tracking starts at the first Strecke, so no day line is printed when i = 0.
    aktDatum = arliste(0).datumstr                                                                '! Tag
    aktTag = arliste(0).tag
    For i = 0 To arliste.Count - 1
      str = arliste(i)
      ' The flag is set on the copy in str and stored back into arliste, so the list that
      ' Kilometerfehler later receives carries it for every element.
      str.benutzt = True
      arliste(i) = str

      ' Called with the new Strecke: it prints the finished day from aktDatum/aktTag and the day
      ' sums, then moves aktDatum and aktTag to str and zeroes the sums. It runs before the week
      ' check, so a week's last day appears above that week's totals.
      If str.datumstr <> aktDatum Then Wochenbericht_Tag_Next(str, fliste, aktDatum, aktTag, tempMin, tempMax, bedeMin, bedeMax, summeTagStr, summeTagAnz, summeTagWeg, summeTagAbbruch, summeTagSSanz, summeTagSSdiff)
      ' Woche_Ende prints and zeroes the previous week before Woche_Next prints the new header and
      ' updates lastWoche.
      If str.woche <> lastWoche Then
        Wochenbericht_Woche_Ende(fliste, summeWocheStr, summeWocheAnz, summeWocheWeg, summeWocheAbbruch, summeWocheSSanz, summeWocheSSdiff)
        Wochenbericht_Woche_Next(str, fliste, lastWoche)
      End If

      ' These additions come after any flush, so the current Strecke counts toward its own new day
      ' and week.
      summeTagStr += str.staende
      summeTagAnz += 1
      summeTagWeg += str.weg

      summeWocheStr += str.staende
      summeWocheAnz += 1
      summeWocheWeg += str.weg

      summeGesamtStr += str.staende
      summeGesamtAnz += 1
      summeGesamtWeg += str.weg

      ' Richtung 9 marks an aborted Strecke: its weg counts both in the Messweg sums and in the
      ' Abbruch sums. CInt rounds, so 123.6 becomes 124.
      If str.richtung = 9 Then
        summeTagAbbruch += CInt(str.weg)
        summeWocheAbbruch += CInt(str.weg)
        summeGesamtAbbruch += CInt(str.weg)
      End If

      ' A non-aborted Strecke with messart 1, 2, 6 or 7 is paired with every later Strecke of
      ' those kinds whose start and end codes are swapped. Only later indexes are scanned, so each
      ' pair is counted once, but one Strecke can pair with several partners.
      If str.richtung <> 9 Then
        If ((str.messart = 1) Or (str.messart = 2) Or (str.messart = 6) Or (str.messart = 7)) Then
          For j = i + 1 To arliste.Count - 1
            partner = arliste(j)
            If partner.richtung <> 9 Then
              If ((partner.messart = 1) Or (partner.messart = 2) Or (partner.messart = 6) Or (partner.messart = 7)) Then
                If (str.apkz = partner.epkz) And (str.epkz = partner.apkz) Then
                  ' mittelweg is the mean length in metres. The partner runs between the same
                  ' points in the other direction, so the dh sum in z is the pair's misclosure. At
                  ' 200 m both weightings below give a factor of 5 (10 - 25 * 0.2 and 1 / 0.2).
                  mittelweg = (str.weg + partner.weg) / 2.0
                  z = str.dh + partner.dh
                  If mittelweg < 200.0 Then
                    ' Below 200 m the squared misclosure is weighted by 10 - 25 * km. For example,
                    ' weg 150 and 150 gives mittelweg 150 and factor 10 - 3.75 = 6.25, so a dh sum
                    ' of 0.4 gives z = 0.16 * 6.25 = 1.0.
                    z = z * z * (10.0 + -25.0 * (mittelweg / 1000.0))
                  Else
                    ' From 200 m on, the squared misclosure is divided by the length in km. For
                    ' example, mittelweg 500 gives z = (dh sum)² / 0.5.
                    z = z * z / (mittelweg / 1000.0)
                  End If
                  ' A pair enters the day sums only with equal datumstr, and the week sums only
                  ' with equal woche; pairs spanning two weeks count in neither. Because the list
                  ' is sorted and i is the earlier element, the day and week sums being filled are
                  ' the current ones.
                  If str.datumstr = partner.datumstr Then
                    summeTagSSanz += 1
                    summeTagSSdiff += z
                  End If
                  If str.woche = partner.woche Then
                    summeWocheSSanz += 1
                    summeWocheSSdiff += z
                  End If
                End If
              End If
            End If
          Next
        End If
      End If

      ' Weather ranges are updated after any flush, so they describe the day this Strecke belongs
      ' to.
      If tempMin > str.lu_temperatur Then tempMin = str.lu_temperatur
      If tempMax < str.lu_temperatur Then tempMax = str.lu_temperatur
      If bedeMin > str.bedeckung Then bedeMin = str.bedeckung
      If bedeMax < str.bedeckung Then bedeMax = str.bedeckung
    Next
    ' Prints the last day; the reset to str's date that follows has no further use.
    Wochenbericht_Tag_Next(str, fliste, aktDatum, aktTag, tempMin, tempMax, bedeMin, bedeMax, summeTagStr, summeTagAnz, summeTagWeg, summeTagAbbruch, summeTagSSanz, summeTagSSdiff)

    ' Closes the last week's block.
    Wochenbericht_Woche_Ende(fliste, summeWocheStr, summeWocheAnz, summeWocheWeg, summeWocheAbbruch, summeWocheSSanz, summeWocheSSdiff)

    ' Strings.Right pads each field to a fixed width (7, 7, 10, 10) and cuts longer values from
    ' the left, so 12345678 in a 7-wide field prints as 2345678. Lengths are converted from metres
    ' to km, so 12345.6 prints as "12.35".
    s = Strings.Right("            " & summeGesamtStr.ToString, 7)
    s = s & Strings.Right("            " & summeGesamtAnz.ToString, 7)
    s = s & Strings.Right("            " & Format(summeGesamtWeg / 1000.0, "0.00"), 10)
    s = s & Strings.Right("            " & Format(summeGesamtAbbruch / 1000.0, "0.00"), 10)

    ' Kilometerfehler receives the complete sorted list, each element with benutzt set by the main
    ' loop.
    kmFehler = 0.0
    kmPaare = 0
    Kilometerfehler(arliste, kmFehler, kmPaare)
    ' The Kilometerfehler column is appended only when it reports kmPaare > 0.
    If kmPaare > 0 Then
      s = s & Strings.Right("           " & Format(kmFehler, "0.00"), 10)
    End If

    fliste.Add("Summen/Ss aller Messungen     " & s)
    fliste.Add("========================================================================================================================")

    SaveListe(fliste, errDatei)
    Return 0
  End Function

  ''' <summary>
  ''' Prints a week header. The year is characters 5 to 8 of datumstr, which uses the ddmmyyyy
  ''' layout read in Wochenbericht_Tag_Next, so datumstr needs at least 8 characters. Setting
  ''' lastWoche ByRef makes the caller's next comparison use this week.
  ''' </summary>
  Private Sub Wochenbericht_Woche_Next(ByVal str As TStrecke, fliste As List(Of String), ByRef lastWoche As Integer)
    fliste.Add("")
    fliste.Add(str.woche & ". Woche " & str.datumstr.Substring(4, 4))
    fliste.Add("                   Von..Bis         Anzahl     Messweg     davon   StdAbw.")
    fliste.Add("Tag Datum        Temp.   Bede.   Aufst.   Str.   in Km   Abbruch      Ss")
    fliste.Add("------------------------------------------------------------------------------------------------------------------------")
    lastWoche = str.woche
  End Sub

  ''' <summary>
  ''' Ss is sqrt(sum z / pairs / 4); for example, an SSdiff of 2.0 over 2 pairs gives sqrt(0.25) =
  ''' 0.50. The block is printed only when summeWocheStr &gt; 0, so the empty call before the first
  ''' week adds nothing, and the Ss column appears only when pairs exist. The sums are zeroed in
  ''' every case.
  ''' </summary>
  Private Sub Wochenbericht_Woche_Ende(fliste As List(Of String), ByRef summeWocheStr As Integer, ByRef summeWocheAnz As Integer, ByRef summeWocheWeg As Double, ByRef summeWocheAbbruch As Integer, ByRef summeWocheSSanz As Integer, ByRef summeWocheSSdiff As Double)
    Dim s As String
    Dim SS As Double

    If summeWocheSSanz > 0 Then
      SS = Math.Sqrt(summeWocheSSdiff / summeWocheSSanz / 4.0)
    End If

    If summeWocheStr > 0 Then
      s = Strings.Right("            " & summeWocheStr.ToString, 7)
      s = s & Strings.Right("            " & summeWocheAnz.ToString, 7)
      s = s & Strings.Right("            " & Format(summeWocheWeg / 1000.0, "0.00"), 10)
      s = s & Strings.Right("            " & Format(summeWocheAbbruch / 1000.0, "0.00"), 10)
      If summeWocheSSanz > 0 Then
        s = s & Strings.Right("            " & Format(SS, "0.00"), 10)
      End If
      fliste.Add("------------------------------------------------------------------------------------------------------------------------")
      fliste.Add("Summen/Ss                     " & s)
      fliste.Add("------------------------------------------------------------------------------------------------------------------------")
    End If
    summeWocheStr = 0
    summeWocheAnz = 0
    summeWocheWeg = 0.0
    summeWocheAbbruch = 0
    summeWocheSSanz = 0
    summeWocheSSdiff = 0.0
  End Sub

  ''' <summary>
  ''' Prints one finished day: the weekday text, lastDatum as dd.mm.yyyy, the temperature and
  ''' cloud-cover ranges as two zero-padded characters (7 becomes "07"), then the same count columns
  ''' as the week line. Afterwards it takes str's date and weekday for the next day and resets every
  ''' day accumulator.
  ''' </summary>
  Private Sub Wochenbericht_Tag_Next(ByVal str As TStrecke, fliste As List(Of String), ByRef lastDatum As String, ByRef lastTag As String, ByRef tempMin As Integer, ByRef tempMax As Integer,
                                     ByRef bedeMin As Integer, ByRef bedeMax As Integer, ByRef summeTagStr As Integer, ByRef summeTagAnz As Integer, ByRef summeTagWeg As Double,
                                     ByRef summeTagAbbruch As Integer, ByRef summeTagSSanz As Integer, ByRef summeTagSSdiff As Double)
    Dim SS As Double

    If summeTagSSanz > 0 Then
      SS = Math.Sqrt(summeTagSSdiff / summeTagSSanz / 4.0)
    End If

    Dim s As String = lastTag
    s = s & "  " & lastDatum.Substring(0, 2) & "." & lastDatum.Substring(2, 2) & "." & lastDatum.Substring(4, 4)
    s = s & "  " & Strings.Right("00" & tempMin.ToString, 2)
    s = s & ".." & Strings.Right("00" & tempMax.ToString, 2)
    s = s & "  " & Strings.Right("00" & bedeMin.ToString, 2)
    s = s & ".." & Strings.Right("00" & bedeMax.ToString, 2)

    s = s & Strings.Right("            " & summeTagStr.ToString, 7)
    s = s & Strings.Right("            " & summeTagAnz.ToString, 7)
    s = s & Strings.Right("            " & Format(summeTagWeg / 1000.0, "0.00"), 10)
    s = s & Strings.Right("            " & Format(summeTagAbbruch / 1000.0, "0.00"), 10)
    If summeTagSSanz > 0 Then
      s = s & Strings.Right("            " & Format(SS, "0.00"), 10)
    End If

    fliste.Add(s)

    lastDatum = str.datumstr
    lastTag = str.tag

    tempMin = 99
    tempMax = -99

    bedeMin = 99
    bedeMax = 0

    summeTagStr = 0
    summeTagAnz = 0
    summeTagWeg = 0.0
    summeTagAbbruch = 0
    summeTagSSanz = 0
    summeTagSSdiff = 0.0

  End Sub

  ''' <summary>
  ''' A yellow background marks a path with no existing file. ToolStripButton11 is enabled only when
  ''' both the data file and the line-course file exist; TxtLinienverlaufsdatei_TextChanged applies
  ''' the same rule from the other box.
  ''' </summary>
  Private Sub TxtMessdatendatei_TextChanged(sender As Object, e As EventArgs) Handles txtMessdatendatei.TextChanged
    If IO.File.Exists(txtMessdatendatei.Text) Then
      txtMessdatendatei.BackColor = Color.White
      If IO.File.Exists(txtLinienverlaufsdatei.Text) Then
        ToolStripButton11.Enabled = True
      Else
        ToolStripButton11.Enabled = False
      End If
    Else
      txtMessdatendatei.BackColor = Color.LightYellow
      ToolStripButton11.Enabled = False
    End If
  End Sub

  Private Sub TxtLinienverlaufsdatei_TextChanged(sender As Object, e As EventArgs) Handles txtLinienverlaufsdatei.TextChanged
    If IO.File.Exists(txtLinienverlaufsdatei.Text) Then
      txtLinienverlaufsdatei.BackColor = Color.White
      If IO.File.Exists(txtMessdatendatei.Text) Then
        ToolStripButton11.Enabled = True
      Else
        ToolStripButton11.Enabled = False
      End If
    Else
      txtLinienverlaufsdatei.BackColor = Color.LightYellow
      ToolStripButton11.Enabled = False
    End If
  End Sub

  ''' <summary>
  ''' Setting txtMessdatendatei.Text raises its TextChanged handler, which updates the colour and
  ''' the button. The directory box then follows the chosen file, so later dialogs open there.
  ''' </summary>
  Private Sub CmdBrowseMessdatendatei_Click(sender As Object, e As EventArgs) Handles cmdBrowseMessdatendatei.Click
    diaOpen.Title = "Datendatei auswählen"
    diaOpen.Filter = "Datendateien (*.dat)|*.dat|Alle Dateien (*.*)|*.*"
    diaOpen.FilterIndex = 0
    diaOpen.InitialDirectory = txtVerzeichnis.Text
    diaOpen.FileName = "*.dat"
    If diaOpen.ShowDialog() = Windows.Forms.DialogResult.OK Then
      txtMessdatendatei.Text = diaOpen.FileName
      txtVerzeichnis.Text = IO.Path.GetDirectoryName(txtMessdatendatei.Text)
    End If
  End Sub

  ''' <summary>
  ''' Same flow as the data-file browse, for .lin files and txtLinienverlaufsdatei.
  ''' </summary>
  Private Sub CmdBrowseLinienverlaufsdatei_Click(sender As Object, e As EventArgs) Handles cmdBrowseLinienverlaufsdatei.Click
    diaOpen.Title = "Linienverlaufsdatei auswählen"
    diaOpen.Filter = "Datendateien (*.lin)|*.lin|Alle Dateien (*.*)|*.*"
    diaOpen.FilterIndex = 0
    diaOpen.InitialDirectory = txtVerzeichnis.Text
    diaOpen.FileName = "*.lin"
    If diaOpen.ShowDialog() = Windows.Forms.DialogResult.OK Then
      txtLinienverlaufsdatei.Text = diaOpen.FileName
      txtVerzeichnis.Text = IO.Path.GetDirectoryName(txtLinienverlaufsdatei.Text)
    End If
  End Sub

  ''' <summary>
  ''' Shared by the menu entry and a toolbar button. The file is checked again after the dialog;
  ''' then Verfahren_Ein, Verfahren_Shift(1, ...), Verfahren_Save and Verfahren_Read run in the same
  ''' order as after saving in MVerfahrenSpeichern_Click.
  ''' </summary>
  Private Sub MVerfahrenOeffnen_Click(sender As Object, e As EventArgs) Handles mVerfahrenOeffnen.Click, ToolStripButton1.Click
    diaOpen.Title = "Verfahrensdatei auswählen"
    diaOpen.Filter = "Verfahrensdateien (*.ini)|*.ini|Alle Dateien (*.*)|*.*"
    diaOpen.FilterIndex = 0
    diaOpen.InitialDirectory = txtVerzeichnis.Text
    diaOpen.FileName = "*.ini"
    If diaOpen.ShowDialog() = Windows.Forms.DialogResult.OK Then
      If IO.File.Exists(diaOpen.FileName) Then
        Verfahren_Ein(diaOpen.FileName)
        Verfahren_Shift(1, diaOpen.FileName)
        Verfahren_Save()
        Verfahren_Read()
      Else
        MessageBox.Show("Verfahrensdatei nicht gefunden. Abbruch.")
      End If
    End If
  End Sub

  ''' <summary>
  ''' After Verfahren_Aus, the directory, land and limit boxes are emptied, and the message lists
  ''' the steps the user completes next.
  ''' </summary>
  Private Sub MVerfahrenNeu_Click(sender As Object, e As EventArgs) Handles mVerfahrenNeu.Click, ToolStripButton10.Click
    Verfahren_Aus()
    txtVerzeichnis.Text = ""
    cmbLand.Text = ""
    cmbFehlergrenzeSchleife.Text = ""
    MessageBox.Show("1. Verfahrensverzeichnis auswählen" & vbNewLine &
                    "2. Messdatendatei auswählen (optional)" & vbNewLine &
                    "3. Linienverlaufsdatei auswählen (optional)" & vbNewLine &
                    "4. Fehlergrenze (Stelle) auswählen" & vbNewLine &
                    "5. Fehlergrenze (Zu und Zh) auswählen" & vbNewLine &
                    "6. Verfahren speichern (optional)",
                    "Neues Verfahren")
  End Sub

  ''' <summary>
  ''' Writes the DAT, LIN and FG keys to the chosen ini file. FG holds cmbLand.SelectedIndex, which
  ''' is -1 when no entry is selected. The same four Verfahren calls as when opening follow.
  ''' </summary>
  Private Sub MVerfahrenSpeichern_Click(sender As Object, e As EventArgs) Handles mVerfahrenSpeichern.Click, ToolStripButton4.Click
    diaSave.Title = "Verfahrensdatei auswählen"
    diaSave.Filter = "Verfahrensdateien (*.ini)|*.ini|Alle Dateien (*.*)|*.*"
    diaSave.FilterIndex = 0
    diaSave.FileName = "*.ini"
    If diaSave.ShowDialog() = Windows.Forms.DialogResult.OK Then
      Ini.Write("Zalvetix", "DAT", txtMessdatendatei.Text, diaSave.FileName)
      Ini.Write("Zalvetix", "LIN", txtLinienverlaufsdatei.Text, diaSave.FileName)
      Ini.Write("Zalvetix", "FG", cmbLand.SelectedIndex.ToString, diaSave.FileName)
      Verfahren_Ein(diaSave.FileName)
      Verfahren_Shift(1, diaSave.FileName)
      Verfahren_Save()
      Verfahren_Read()
    End If
  End Sub

  ''' <summary>
  ''' Menu entries 1 to 9 map entry n to verfahren(n - 1).
  ''' </summary>
  Private Sub MVerfahren1_Click(sender As Object, e As EventArgs) Handles mVerfahren1.Click
    Verfahren_Set(verfahren(0))
  End Sub

  Private Sub MVerfahren2_Click(sender As Object, e As EventArgs) Handles mVerfahren2.Click
    Verfahren_Set(verfahren(1))
  End Sub

  Private Sub MVerfahren3_Click(sender As Object, e As EventArgs) Handles mVerfahren3.Click
    Verfahren_Set(verfahren(2))
  End Sub

  Private Sub MVerfahren4_Click(sender As Object, e As EventArgs) Handles mVerfahren4.Click
    Verfahren_Set(verfahren(3))
  End Sub

  Private Sub MVerfahren5_Click(sender As Object, e As EventArgs) Handles mVerfahren5.Click
    Verfahren_Set(verfahren(4))
  End Sub

  Private Sub MVerfahren6_Click(sender As Object, e As EventArgs) Handles mVerfahren6.Click
    Verfahren_Set(verfahren(5))
  End Sub

  Private Sub MVerfahren7_Click(sender As Object, e As EventArgs) Handles mVerfahren7.Click
    Verfahren_Set(verfahren(6))
  End Sub

  Private Sub MVerfahren8_Click(sender As Object, e As EventArgs) Handles mVerfahren8.Click
    Verfahren_Set(verfahren(7))
  End Sub

  Private Sub MVerfahren9_Click(sender As Object, e As EventArgs) Handles mVerfahren9.Click
    Verfahren_Set(verfahren(8))
  End Sub

  Private Sub MVerfahrenBeenden_Click(sender As Object, e As EventArgs) Handles mVerfahrenBeenden.Click
    Application.Exit()
  End Sub

  Private Sub MBearbeitenUmsetzen_Click(sender As Object, e As EventArgs) Handles mBearbeitenUmsetzen.Click, ToolStripButton2.Click
    My.Forms.FrmUniform.ShowDialog()
  End Sub

  ''' <summary>
  ''' Source and target of FrmZuordnung are both preset to the current directory before the modal
  ''' dialog opens.
  ''' </summary>
  Private Sub MBearbeitenZuordnung_Click(sender As Object, e As EventArgs) Handles mBearbeitenZuordnung.Click, ToolStripButton3.Click
    My.Forms.FrmZuordnung.txtQuelldatei.Text = txtVerzeichnis.Text
    My.Forms.FrmZuordnung.txtZielverzeichnis.Text = txtVerzeichnis.Text
    My.Forms.FrmZuordnung.ShowDialog()
  End Sub

  ''' <summary>
  ''' For a chosen file x.txt in folder d, errors go to d\x.err.txt and the raw list to d\x.roh.txt.
  ''' </summary>
  Private Sub MBearbeitenTagesdatenAuswerten_Click(sender As Object, e As EventArgs) Handles mBearbeitenTagesdatenAuswerten.Click, ToolStripButton12.Click
    Dim schlDatei As String = gOptionen.Schlüsseldatei
    Dim datDatei As String = ""
    Dim errDatei As String
    Dim rohDatei As String
    Dim landNr As Integer = 0
    Dim landCode As String = ""
    Dim arr() As String
    'Characters Trennzeichen
    Dim trenner() As Char = {","c}

    diaOpen.Filter = "Tagesdateien|*.txt|Alle Dateien|*.*"
    diaOpen.FilterIndex = 0
    diaOpen.FileName = "*.txt"
    If diaOpen.ShowDialog() = Windows.Forms.DialogResult.OK Then
      datDatei = diaOpen.FileName
      If Not IO.File.Exists(datDatei) Then
        MsgBox("Messdatendatei nicht gefunden. Abbruch.")
        Exit Sub
      End If
      errDatei = IO.Path.GetDirectoryName(datDatei) & "\" & IO.Path.GetFileNameWithoutExtension(datDatei) & ".err.txt"
      rohDatei = IO.Path.GetDirectoryName(datDatei) & "\" & IO.Path.GetFileNameWithoutExtension(datDatei) & ".roh.txt"

      Cursor = Cursors.WaitCursor
      If TestDAT(errDatei, datDatei, schlDatei) = 0 Then
        ' cmbLand text is split at commas: "3,AB" gives landNr 3 and landCode "AB". Fewer than two
        ' non-empty parts ends with a message, and CInt throws when the first part is not numeric.
        arr = cmbLand.Text.Split(trenner, StringSplitOptions.RemoveEmptyEntries)
        If arr.Count > 1 Then
          landNr = CInt(arr(0))
          landCode = arr(1)
          Rohdatenliste(errDatei, rohDatei, datDatei, schlDatei, landNr, landCode)
          DateiImEditorÖffnen(rohDatei)
        Else
          Cursor = Cursors.Default
          MessageBox.Show("Es ist keine Einstellung für die Fehlergrenzen ausgewählt. Abbruch.")
        End If
      Else
        Cursor = Cursors.Default
        DateiImEditorÖffnen(errDatei)
      End If
      ' Runs after both the success and the error branch.
      Schltab_Kill()
      Cursor = Cursors.Default
    End If
  End Sub

  ''' <summary>
  ''' Uses the same .err.txt naming as the other handlers, but has no separate existence check after
  ''' the dialog.
  ''' </summary>
  Private Sub MBearbeitenTestTag_Click(sender As Object, e As EventArgs) Handles mBearbeitenTestTag.Click, ToolStripButton8.Click
    Dim datDatei As String = ""
    Dim fehlerDatei As String = ""
    Dim schlDatei As String = gOptionen.Schlüsseldatei
    diaOpen.Title = "Datendatei auswählen"
    diaOpen.Filter = "Datendateien (*.dat;*.txt)|*.dat;*.txt|Alle Dateien (*.*)|*.*"
    diaOpen.FilterIndex = 0
    If diaOpen.ShowDialog() = Windows.Forms.DialogResult.OK Then
      Cursor = Cursors.WaitCursor
      datDatei = diaOpen.FileName
      fehlerDatei = IO.Path.GetDirectoryName(datDatei) & "\" & IO.Path.GetFileNameWithoutExtension(datDatei) & ".err.txt"

      If TestDAT(fehlerDatei, datDatei, schlDatei) = 0 Then
        Cursor = Cursors.Default
        MessageBox.Show("Keine Fehler.")
      Else
        Cursor = Cursors.Default
        DateiImEditorÖffnen(fehlerDatei)
      End If
      Schltab_Kill()
    End If
  End Sub

  ''' <summary>
  ''' Writes to a .tst.txt file next to the data file, so the .err.txt written by other handlers is
  ''' left as it is.
  ''' </summary>
  Private Sub MBearbeitenTest_Click(sender As Object, e As EventArgs) Handles mBearbeitenTest.Click
    Dim schlDatei As String = gOptionen.Schlüsseldatei
    Dim datDatei As String = txtMessdatendatei.Text
    Dim errDatei As String = IO.Path.GetDirectoryName(datDatei) & "\" & IO.Path.GetFileNameWithoutExtension(datDatei) & ".tst.txt"

    Cursor = Cursors.WaitCursor
    If TestDAT(errDatei, datDatei, schlDatei) = 0 Then
      Cursor = Cursors.Default
      MessageBox.Show("Keine Fehler.")
    Else
      Cursor = Cursors.Default
      DateiImEditorÖffnen(errDatei)
    End If
    Schltab_Kill()
  End Sub

  ''' <summary>
  ''' fliste is cleared before TestLIN, the only handler here that does so; no Schltab_Kill follows.
  ''' </summary>
  Private Sub MBearbeitenTestLin_Click(sender As Object, e As EventArgs) Handles mBearbeitenTestLin.Click
    Dim linDatei As String = txtLinienverlaufsdatei.Text
    Dim errDatei As String = IO.Path.GetDirectoryName(linDatei) & "\" & IO.Path.GetFileNameWithoutExtension(linDatei) & ".err.txt"
    Cursor = Cursors.WaitCursor
    fliste.Clear()
    If TestLIN(errDatei, linDatei) = 0 Then
      Cursor = Cursors.Default
      MessageBox.Show("Keine Fehler.")
    Else
      Cursor = Cursors.Default
      DateiImEditorÖffnen(errDatei)
    End If
  End Sub

  ''' <summary>
  ''' The .hae.txt header file is produced only when TestDAT returns 0; otherwise the error file is
  ''' opened.
  ''' </summary>
  Private Sub MBearbeitenHae_Click(sender As Object, e As EventArgs) Handles mBearbeitenHae.Click
    Dim schlDatei As String = gOptionen.Schlüsseldatei
    Dim datDatei As String = txtMessdatendatei.Text
    Dim errDatei As String = IO.Path.GetDirectoryName(datDatei) & "\" & IO.Path.GetFileNameWithoutExtension(datDatei) & ".err.txt"
    Dim haeDatei As String = IO.Path.GetDirectoryName(datDatei) & "\" & IO.Path.GetFileNameWithoutExtension(datDatei) & ".hae.txt"

    Cursor = Cursors.WaitCursor
    If TestDAT(errDatei, datDatei, schlDatei) = 0 Then
      Headerdaten(haeDatei, datDatei, schlDatei)
      Cursor = Cursors.Default
      DateiImEditorÖffnen(haeDatei)
    Else
      Cursor = Cursors.Default
      DateiImEditorÖffnen(errDatei)
    End If
    Schltab_Kill()
  End Sub

  ''' <summary>
  ''' Same flow as MBearbeitenTagesdatenAuswerten_Click, but it takes the data file from the text
  ''' box and checks that it exists before deriving the .err.txt and .roh.txt names.
  ''' </summary>
  Private Sub MBearbeitenRoh_Click(sender As Object, e As EventArgs) Handles mBearbeitenRoh.Click, ToolStripButton13.Click
    Dim schlDatei As String = gOptionen.Schlüsseldatei
    Dim datDatei As String = txtMessdatendatei.Text
    Dim errDatei As String
    Dim rohDatei As String
    Dim landNr As Integer = 0
    Dim landCode As String = ""
    Dim arr() As String
    'Characters Trennzeichen
    Dim trenner() As Char = {","c}

    If Not IO.File.Exists(datDatei) Then
      MsgBox("Messdatendatei nicht gefunden. Abbruch.")
      Exit Sub
    End If
    errDatei = IO.Path.GetDirectoryName(datDatei) & "\" & IO.Path.GetFileNameWithoutExtension(datDatei) & ".err.txt"
    rohDatei = IO.Path.GetDirectoryName(datDatei) & "\" & IO.Path.GetFileNameWithoutExtension(datDatei) & ".roh.txt"

    Cursor = Cursors.WaitCursor
    If TestDAT(errDatei, datDatei, schlDatei) = 0 Then
      arr = cmbLand.Text.Split(trenner, StringSplitOptions.RemoveEmptyEntries)
      If arr.Count > 1 Then
        landNr = CInt(arr(0))
        landCode = arr(1)
        Rohdatenliste(errDatei, rohDatei, datDatei, schlDatei, landNr, landCode)
        Cursor = Cursors.Default
        DateiImEditorÖffnen(rohDatei)
      Else
        Cursor = Cursors.Default
        MessageBox.Show("Es ist keine Einstellung für die Fehlergrenzen ausgewählt. Abbruch.")
      End If
    Else
      Cursor = Cursors.Default
      DateiImEditorÖffnen(errDatei)
    End If
    Schltab_Kill()
  End Sub

End Class
