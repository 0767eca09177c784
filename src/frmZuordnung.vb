Imports System.IO

''' <summary>
''' The form's handlers collect a source file and a target folder and pass them to the shared
''' routines, which do the actual file work. The error log is written next to the source file, and
''' the source file is deleted after a run that finishes without an exception.
''' </summary>
Public Class FrmZuordnung
    ' Zuordnung der Tagesdaten zu den Arbeitsdaten
    ' -Einlesen der Tagesdaten (Zwirnformat)
    ' -Auftrennen in Dateien nach Arbeitsnummer
    ' -Anhängen der Strecken an die Arbeitsdateien

    Private Sub SaveListe(ByVal fliste As List(Of String), ByVal datei As String)

        Dim fzeile As String
        ' This constructor overwrites an existing file, so every run that produces messages
        ' replaces the previous log completely.
        Dim swriter As New StreamWriter(datei)
        For Each fzeile In fliste
            swriter.WriteLine(fzeile)
        Next
        swriter.Flush()
        swriter.Close()

    End Sub

    ''' <summary>
    ''' The lines are written in list order to the end of the target file, and the file is created
    ''' if it does not exist. The list itself is not changed, so the caller clears it afterwards.
    ''' </summary>
    Public Shared Sub AppendDatei(ByVal zdatei As String, ByRef zliste As List(Of String))

        Dim zzeile As String
        Dim swriter As StreamWriter

        If File.Exists(zdatei) Then
            swriter = File.AppendText(zdatei)
        Else
            swriter = File.CreateText(zdatei)
        End If

        For Each zzeile In zliste
            swriter.WriteLine(zzeile)
        Next
        swriter.Flush()
        swriter.Close()

    End Sub

    ''' <summary>
    ''' The target file is scanned with the same tokenizer as the source. The latest DATUM, ZEIT(B)
    ''' and BEOB values seen are kept, and at every VERSION after the first they are compared with
    ''' the current block's key. A match adds a message to fliste and returns True. An unreadable
    ''' file is treated as containing no duplicate, so the caller appends the block anyway.
    ''' </summary>
    Public Shared Function Doppeltest(ByRef fliste As List(Of String),
            ByVal zdatei As String,
            ByVal _apkz As String,
            ByVal _epkz As String,
            ByVal _datum As String, ByVal _zeit As String, ByVal _beob As String) As Boolean

        ' Doppeltest
        ' -Übergabe der Zieldatei
        ' -Übergabe der aktuellen Datenzeile (_datum, _zeit, _beob)
        '   zum Vergleich mit alle anderen vorhandenen aktuellen Datenzeilen
        ' -Zurückgeben, wenn Datenzeile in der zu testenen Datei vorhanden ist

        Dim dateiDatum As String = ""
        ' These values are not reset between blocks, so a block without one of the keywords keeps
        ' the value from an earlier block.
        Dim dateiZeit As String = ""
        Dim dateiBeob As String = ""

        ' A missing target file cannot contain duplicates, so the caller goes on and creates it.
        If Not File.Exists(zdatei) Then Return False

        Dim separators As Char() = {" "c, ","c}
        Dim fstring As String
        Dim array As String()
        Dim k As Integer
        ' The first VERSION only opens a block; there is no finished block before it to compare.
        Dim versioncheck As Boolean = False

        Try
            For Each ZEILE As String In File.ReadAllLines(zdatei)

                ' Splitting on blanks and commas with empty entries removed turns "BEOB, 7" into
                ' {"BEOB","7"}, so the value is always the next token.
                array = ZEILE.Split(separators, StringSplitOptions.RemoveEmptyEntries)
                For k = 0 To array.Length - 1
                    ' Keywords match regardless of case; the value keeps its original case and is
                    ' compared exactly.
                    Select Case array(k).ToUpper
                        Case "VERSION"
                            If versioncheck = True Then
                                If _datum = dateiDatum And _zeit = dateiZeit And _beob = dateiBeob Then
                                    fstring = _apkz & " - " & _epkz & ": " & "Bereits in der Zieldatei vorhanden."
                                    fliste.Add(fstring)
                                    Return True
                                End If
                            End If
                            versioncheck = True

                        Case "DATUM"
                            ' If the keyword is the last token on its line, ElementAtOrDefault
                            ' yields Nothing, which VB's = operator compares like an empty string.
                            dateiDatum = array.ElementAtOrDefault(k + 1)

                        Case "ZEIT(B)"
                            dateiZeit = array.ElementAtOrDefault(k + 1)

                        Case "BEOB"
                            dateiBeob = array.ElementAtOrDefault(k + 1)
                    End Select
                Next

            Next

            ' Letzter Block der Zieldatei
            If _datum = dateiDatum And _zeit = dateiZeit And _beob = dateiBeob Then
                ' The last block in the file is not followed by a VERSION, so it is compared here
                ' after the loop. For an empty target file all three values stay empty and match
                ' only an all-empty key.
                fstring = _apkz & " - " & _epkz & ": " & "Bereits in der Zieldatei vorhanden."
                fliste.Add(fstring)
                Return True
            End If
        Catch ex As Exception
            ' Datei kann nicht gelesen werden
        End Try

        ' This is reached when no block matched, and also after a swallowed read error.
        Doppeltest = False
    End Function

    ''' <summary>
    ''' The path is built as verz\arbnr.dat and then normalised. Its folder must equal the full path
    ''' of verz, ignoring case and trailing separators. Example: verz C:\Arb with arbnr 123 gives
    ''' C:\Arb\123.dat, but arbnr ..\x resolves to C:\x.dat in folder C:\ and yields Nothing. An
    ''' exception from GetFullPath is not caught here and reaches the caller's handler.
    ''' </summary>
    Private Shared Function Zieldateiname(ByVal verz As String, ByVal arbnr As String) As String

        ' Dateiname aus Zielverzeichnis und Arbeitsnummer bilden;
        ' Nothing, wenn die Datei nicht direkt im Zielverzeichnis liegt
        Dim zdatei As String = verz & "\" & arbnr & ".dat"
        Dim basis As String = Path.GetFullPath(verz & "\")
        Dim voll As String = Path.GetFullPath(zdatei)
        If Not String.Equals(Path.GetDirectoryName(voll).TrimEnd("\"c, Path.DirectorySeparatorChar), basis.TrimEnd("\"c, Path.DirectorySeparatorChar),
                             StringComparison.OrdinalIgnoreCase) Then
            Return Nothing
        End If
        Return zdatei

    End Function

    ''' <summary>
    ''' The source file is read line by line into zliste until the next VERSION shows that a block
    ''' is complete. The block is then flushed using the keys collected so far: it is rejected for
    ''' an invalid number, skipped as a duplicate, or appended to its work file. Returns -1 when the
    ''' source is missing or an exception occurs, otherwise 0. After a normal run summe equals hinzu
    ''' plus nicht.
    ''' </summary>
    Public Shared Function Datei_Zuordnung(ByRef fliste As List(Of String),
                                     ByVal qdatei As String,
                                     ByVal verz As String,
                                     ByRef summe As Integer,
                                     ByRef hinzu As Integer,
                                     ByRef nicht As Integer
                                              ) As Integer

        Dim zdatei As String
        Dim zliste As New List(Of String)

        Dim _apkz As String = ""
        Dim _epkz As String = ""
        ' ARB_NR, like the other keys, is not cleared between blocks, so a block without ARB_NR
        ' goes to the previous block's work file.
        Dim _arbnr As String = ""
        Dim _datum As String = ""
        Dim _zeit As String = ""
        Dim _beob As String = ""

        ' testen ob Tagesdatei da ist
        If Not File.Exists(qdatei) Then Return -1

        Dim separators As Char() = {" "c, ","c}
        Dim array As String()
        Dim k As Integer
        Dim versioncheck As Boolean = False

        ' The counters are reset only after the existence check, so an early -1 leaves the
        ' caller's values unchanged.
        summe = 0
        hinzu = 0
        nicht = 0

        Try
            ' Lines before the first VERSION stay in zliste and are written together with the
            ' first block.
            For Each ZEILE As String In File.ReadAllLines(qdatei)

                ' zeile merken
                zliste.Add(ZEILE)

                ' zeile in array zerlegen
                array = ZEILE.Split(separators, StringSplitOptions.RemoveEmptyEntries)
                For k = 0 To array.Length - 1

                    ' zeile scannen
                    Select Case array(k).ToUpper

                        Case "VERSION"
                            If versioncheck = True Then
                                ' Zeile werden nach dem neuen Eintrag entfernt
                                zdatei = Zieldateiname(verz, _arbnr)
                                ' The VERSION line was already added at the top of this iteration.
                                ' It is taken off here so it is not written with the finished
                                ' block, and it is re-added at 185 as the first line of the next
                                ' block.
                                zliste.RemoveAt(zliste.Count - 1)
                                summe += 1
                                ' An unusable work number is logged and counted as not assigned;
                                ' nothing is written for this block.
                                If zdatei Is Nothing Then
                                    fliste.Add(_apkz & " - " & _epkz & ": " & "Ungültige Arbeitsnummer.")
                                    nicht += 1
                                ElseIf Doppeltest(fliste, zdatei, _apkz, _epkz, _datum, _zeit, _beob) = False Then
                                    ' Datei speichern
                                    hinzu += 1
                                    AppendDatei(zdatei, zliste)
                                Else
                                    ' Zeile nicht hinzufügen
                                    ' nichts machen
                                    nicht += 1
                                End If
                                ' alle Zeilen ohne Version entfernen
                                zliste.Clear()           ' alle sind weg
                                zliste.Add(ZEILE)        ' 1. Zeile setzen
                            End If
                            ' Keywords that follow VERSION on the same line are read after the
                            ' flush, so they belong to the new block.
                            versioncheck = True
                        Case "P_ANF"
                            _apkz = array.ElementAtOrDefault(k + 1)
                        Case "P_END"
                            _epkz = array.ElementAtOrDefault(k + 1)
                        Case "ARB_NR"
                            _arbnr = array.ElementAtOrDefault(k + 1)

                        Case "DATUM"
                            _datum = array.ElementAtOrDefault(k + 1)
                        Case "ZEIT(B)"
                            _zeit = array.ElementAtOrDefault(k + 1)
                        Case "BEOB"
                            _beob = array.ElementAtOrDefault(k + 1)
                    End Select
                Next

            Next
            ' Last strecke gehen
            zdatei = Zieldateiname(verz, _arbnr)
            ' The last block is flushed after the loop. A source with no VERSION at all is handled
            ' as a single block, so summe becomes 1.
            summe += 1
            If zdatei Is Nothing Then
                fliste.Add(_apkz & " - " & _epkz & ": " & "Ungültige Arbeitsnummer.")
                nicht += 1
            ElseIf Doppeltest(fliste, zdatei, _apkz, _epkz, _datum, _zeit, _beob) = False Then
                ' Datei speichern
                hinzu += 1
                AppendDatei(zdatei, zliste)
            Else
                ' Zeile nicht hinzufügen
                ' nichts machen
                nicht += 1
            End If
        Catch ex As Exception
            ' Blocks appended before the error stay in their work files, and the counters hold the
            ' partial totals.
            fliste.Add(_apkz & " - " & _epkz & ex.Message & ": " & "Fehler bei der Zuordnung.")
            Return -1
        End Try

        Datei_Zuordnung = 0

    End Function
    ''' <summary>
    ''' The log button stays disabled until a run has produced messages.
    ''' </summary>
    Private Sub FrmZuordnung_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        cmdProtokoll.Enabled = False
        lblFehlerhinweis.Visible = False
    End Sub

    Private Sub FrmZuordnung_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' The form sees this key only when it has focus itself or KeyPreview is enabled.
        If e.KeyValue = Keys.Escape Then Me.Close()
    End Sub

    Private Sub CmdStart_Click(sender As Object, e As EventArgs) Handles cmdStart.Click

        ' Funktion
        ' -Zuordnen aller Strecken der Quelldatei zu den Arbeitsdateien
        ' -Protokoll der Fehler schreiben

        Dim rliste As New List(Of String)
        Dim fdatei As String = ""

        Dim filenlist As New List(Of String)

        Dim summe As Integer = 0
        Dim hinzu As Integer = 0
        Dim nicht As Integer = 0

        Me.Cursor = Cursors.WaitCursor

        cmdProtokoll.Enabled = False
        lblFehlerhinweis.Visible = False

        ' Quelldatei vorbelegt
        If File.Exists(txtQuelldatei.Text) Then
            ' The log lies beside the source with ".err.txt" replacing the extension, for example
            ' D:\in\tag.txt becomes D:\in\tag.err.txt. CmdProtokoll_Click rebuilds the same name,
            ' so both places must change together.
            fdatei = Path.GetDirectoryName(txtQuelldatei.Text) & "\" &
                     Path.GetFileNameWithoutExtension(txtQuelldatei.Text) & ".err.txt"
            Dim ergebnis As Integer = Datei_Zuordnung(rliste, txtQuelldatei.Text, txtZielverzeichnis.Text, summe, hinzu, nicht)

            ' Without messages no log is written, so a log from an earlier run stays as it was.
            If rliste.Count > 0 Then
                ' Protokolliste schreiben
                SaveListe(rliste, fdatei)
            End If
            ' Duplicates and invalid work numbers still return 0, so the source is deleted even
            ' when some blocks were not assigned; those blocks are listed in the log.
            If ergebnis = 0 Then
                ' Quelldatei löschen
                File.Delete(txtQuelldatei.Text)
                MessageBox.Show("Tagesdaten erfolgreich zugeordnet." & vbLf & vbLf &
                                "Es wurden " & summe & " Strecken bearbeitet." & vbLf &
                                "Es wurden " & hinzu & " Strecken zugeordnet." & vbLf &
                                "Es wurden " & nicht & " Strecken nicht zugeordnet.")
            Else
                MessageBox.Show("Fehler bei der Zuordnung. Die Quelldatei wurde nicht gelöscht.")
            End If
        Else
            MessageBox.Show("Quelldatei nicht gefunden.")
        End If

        ' This also runs after a failed run, because rliste then holds the exception message.
        If rliste.Count > 0 Then
            cmdProtokoll.Enabled = True
            lblFehlerhinweis.Visible = True
        End If

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub CmdProtokoll_Click(sender As Object, e As EventArgs) Handles cmdProtokoll.Click
        ' The file opened here is the log written by CmdStart_Click; it exists only if that run
        ' produced messages.
        DateiImEditorÖffnen(Path.GetDirectoryName(txtQuelldatei.Text) & "\" & Path.GetFileNameWithoutExtension(
                            txtQuelldatei.Text) & ".err.txt")
    End Sub


    Private Sub TxtQuelldatei_TextChanged(sender As Object, e As EventArgs) Handles txtQuelldatei.TextChanged
        ' A missing source file is marked light yellow as a warning; typing is not blocked.
        If File.Exists(txtQuelldatei.Text) Then
            txtQuelldatei.BackColor = Color.White
        Else
            txtQuelldatei.BackColor = Color.LightYellow
        End If
    End Sub
    Private Sub TxtZielverzeichnis_TextChanged(sender As Object, e As EventArgs) Handles txtZielverzeichnis.TextChanged
        ' The target folder gets the same yellow marking when it does not exist.
        If Directory.Exists(txtZielverzeichnis.Text) Then
            txtZielverzeichnis.BackColor = Color.White
        Else
            txtZielverzeichnis.BackColor = Color.LightYellow
        End If
    End Sub
    Private Sub CmdBrowseQuelldatei_Click(sender As Object, e As EventArgs) Handles cmdBrowseQuelldatei.Click
        ' Dateiendung festlegen
        diaOpen.Filter = "Datendateien (*.txt)|*.txt|Alle Dateien (*.*)|*.*"
        ' Filtertext auswählen
        diaOpen.FilterIndex = 0
        ' Clearing the name stops the dialog from proposing the previously chosen file.
        diaOpen.FileName = ""

        If diaOpen.ShowDialog() <> DialogResult.OK Then
            Return
        End If
        ' Setting Text raises TextChanged, which updates the background colour.
        txtQuelldatei.Text = diaOpen.FileName
    End Sub
    Private Sub CmdBrowseZielverzeichnis_Click(sender As Object, e As EventArgs) Handles cmdBrowseZielverzeichnis.Click
        If diaDire.ShowDialog() <> DialogResult.OK Then
            Return
        End If
        ' The chosen folder goes through TxtZielverzeichnis_TextChanged as well, so the yellow
        ' marking is refreshed.
        txtZielverzeichnis.Text = diaDire.SelectedPath
    End Sub
    Private Sub CmdSchliessen_Click(sender As Object, e As EventArgs) Handles cmdSchliessen.Click
        Me.Close()
    End Sub

    Private Sub CmdInfo_Click(sender As Object, e As EventArgs) Handles cmdInfo.Click
        ' This text describes the duplicate key (date, time, observer number) and the target file
        ' naming, so it must be kept in line with Doppeltest and Zieldateiname.
        MessageBox.Show("Ablauf:" & vbCrLf &
                        vbCrLf &
                        "1. Dateiname der Quelldatei (Geräterohdatendatei) wählen" & vbCrLf &
                        "2. Name des Zielverzeichnis aller Arbeiten wählen" & vbCrLf &
                    "3. 'Start' anklicken" & vbCrLf &
                        "    - Einlesen der Datenzeilen aus der Quelldatei" & vbCrLf &
                        "    - Suche nach dem Schlüsselwort 'VERSION'" & vbCrLf &
                        "    - Testen ob die aktuelle Strecke bereits vorhanden ist" & vbCrLf &
                        "      - Die Strecke gilt als vorhanden wenn folgende Einträge identisch sind" & vbCrLf &
                        "        - Datum, Uhrzeit und Beobachternummer" & vbCrLf &
                        "    - Übernahme der Strecke an das Ende Zieldatei, wenn nicht vorhanden" & vbCrLf &
                        "      - Die Dateien im Zielverzeichnis werden, falls nicht vorhanden," & vbCrLf &
                        "         automatisch erstellt" & vbCrLf &
                        "      - Der Dateiname wird automatisch gebildet aus:" & vbCrLf &
                        "        - Zielverzeichnis und Arbeitsnummer.DAT" & vbCrLf &
                    "4. ab 1. wiederholen oder 'Schließen' anklicken" & vbCrLf &
                        vbCrLf &
                        "Mögliche Fehler:" & vbCrLf &
                        vbCrLf &
                        "- Die Quelldatei wurde nicht gefunden (Warnung)" & vbCrLf &
                        "- Die Quelldatei ist leer (Warnung)" & vbCrLf &
                        "- Die Quelldatei hat nicht die richtige Datenstruktur" & vbCrLf &
                        "- Wichtige, nicht veränderbare Headerdaten fehlen oder sind falsch" & vbCrLf &
                        vbCrLf &
                        "Weitere Fehlermeldungen können im Protokoll nachgelesen werden." & vbCrLf &
                        vbCrLf &
                        "Quelldateien die nicht existieren werden gelb gekennzeichnet." & vbCrLf &
                        "Zielverzeichnisse die nicht existieren werden gelb gekennzeichnet.",
                        "Info - Datenzuordnung")
    End Sub
End Class
