' Menu and toolbar handlers of the main form that take the measurement file named in
' txtMessdatendatei and produce text reports from it, or open them in an editor. Each report sits
' in the measurement file's folder under its base name plus a suffix such as .err.txt, .lvz.txt,
' .wob.txt or .pkt.txt, so the generating and the viewing handlers find the same files. Generating
' handlers first run the checks TestDAT (and TestLIN for the line directory), which report to the
' .err.txt file. If the checks fail, that error file is opened instead of the report, and the key
' table is unloaded afterwards. Choosing a country fills the error-limit combo box, whose selected
' text the line-directory handler later reads.
Imports System.IO
Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base class dispose run even if disposing the component list
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#Region "Menüeinträge"

    'Datei bearbeiten
#Region "Datei bearbeiten"
#Region "MBearbeitenLvz_Click()"
    ''' <summary>
    ''' Builds the line directory from the measurement file, the line course file and the key file,
    ''' with country-specific error limits.
    ''' </summary>
    Private Sub MBearbeitenLvz_Click(sender As Object, e As EventArgs) Handles mBearbeitenLvz.Click, ToolStripButton14.Click
        'Eine DAT mit Liste der Ordnungen mit zugehörigen Linienverlaufsdateien erzeugen.

        Dim strSlfDat As String = gOptionen.Schlüsseldatei
        Dim strMesDat As String = txtMessdatendatei.Text
        ' Only the measurement file is checked here, so a missing file stops the handler before
        ' the wait cursor is set or the key table is touched.
        If File.Exists(strMesDat) = False Then
            MsgBox("Messdatendatei nicht gefunden. Abbruch.")
            Exit Sub
        End If
        Dim strLinDat As String = txtLinienverlaufsdatei.Text

        'Errordatei
        Dim strErrDat As String = Path.GetDirectoryName(strMesDat) & "\" & Path.GetFileNameWithoutExtension(strMesDat) & ".err.txt"

        ' Example: a measurement file C:\Mess\A12.dat gives C:\Mess\A12.err.txt for errors and
        ' C:\Mess\A12.lvz.txt for the result.
        Dim ordnungsdatei As String = Path.GetDirectoryName(strMesDat) & "\" & Path.GetFileNameWithoutExtension(strMesDat) & ".lvz.txt"
        Dim land As Integer = 0
        Dim landCode As String = ""
        Dim trenner() As Char = {","c}
        Me.Cursor = Cursors.WaitCursor
        ' The check results are added and must total zero. VB's + evaluates both operands, so
        ' TestLIN runs and writes its findings even when TestDAT already reported problems.
        If TestDAT(strErrDat, strMesDat, strSlfDat) + TestLIN(strErrDat, strLinDat) = 0 Then
            'Einstellungen für die Fehlergrenzen laden
            Dim eingabe() As String = cmbLand.Text.Split(trenner, StringSplitOptions.RemoveEmptyEntries)
            If eingabe.Count > 1 Then
                land = CInt(eingabe(0))
                landCode = eingabe(1)
                ' The loop error limit comes from the text of cmbFehlergrenzeSchleife, which
                ' CmbLand_SelectedValueChanged fills and preselects.
                Linienverzeichnis(ordnungsdatei, strMesDat, strLinDat, strSlfDat, land, landCode, CInt(cmbFehlergrenzeSchleife.Text))
                Me.Cursor = Cursors.Default
                ' The cursor is reset before the editor opens, so it does not stay busy while the
                ' report is shown.
                DateiImEditorÖffnen(ordnungsdatei)
            Else
                Me.Cursor = Cursors.Default
                MessageBox.Show("Es ist keine Einstellung für die Fehlergrenzen ausgewählt. Abbruch.")
            End If

        Else
            Me.Cursor = Cursors.Default
            DateiImEditorÖffnen(strErrDat)
        End If

        ' Reached on every path after the file check, whether the report was written, validation
        ' failed or no limits were selected.
        Schltab_Kill() 'Schlüsseltabelle entladen
    End Sub
#End Region

#Region "MBearbeitenWob_Click"
    ''' <summary>
    ''' Writes the weekly report into the .wob.txt file after the measurement file alone passes
    ''' TestDAT. No line course file is involved.
    ''' </summary>
    Private Sub MBearbeitenWob_Click(sender As Object, e As EventArgs) Handles mBearbeitenWob.Click, ToolStripButton15.Click
        Dim strSlfDat As String = gOptionen.Schlüsseldatei
        Dim strMesDat As String = txtMessdatendatei.Text
        If Not File.Exists(strMesDat) Then
            MsgBox("Messdatendatei nicht gefunden. Abbruch.")
            Exit Sub
        End If

        'Errordatei
        Dim strErrDat As String = Path.GetDirectoryName(strMesDat) & "\" & Path.GetFileNameWithoutExtension(strMesDat) & ".err.txt"
        Dim strWobDat As String = Path.GetDirectoryName(strMesDat) & "\" & Path.GetFileNameWithoutExtension(strMesDat) & ".wob.txt"

        Me.Cursor = Cursors.WaitCursor
        If TestDAT(strErrDat, strMesDat, strSlfDat) = 0 Then
            Wochenbericht(strWobDat, strMesDat, strSlfDat)
            Me.Cursor = Cursors.Default
            DateiImEditorÖffnen(strWobDat)
        Else
            Me.Cursor = Cursors.Default
            DateiImEditorÖffnen(strErrDat)
        End If

        Schltab_Kill() 'Schlüsseltabelle entladen
    End Sub
#End Region

#Region "MBearbeitenPunktliste_Click"
    ''' <summary>
    ''' Writes a point list for a measurement file. If the text box path does not exist, a file
    ''' dialog offers another .dat file.
    ''' </summary>
    Private Sub MBearbeitenPunktliste_Click(sender As Object, e As EventArgs) Handles mBearbeitenPunktliste.Click
        Dim strMesDat As String = ""
        If File.Exists(txtMessdatendatei.Text) Then
            strMesDat = txtMessdatendatei.Text
        Else
            diaOpen.Title = "Datendatei auswählen"
            diaOpen.Filter = "Datendateien (*.dat)|*.dat|Alle Dateien (*.*)|*.*"
            diaOpen.FilterIndex = 0
            diaOpen.FileName = "*.dat"
            If diaOpen.ShowDialog() = DialogResult.OK Then
                ' The chosen file is used only for this run and is not written back to
                ' txtMessdatendatei.
                strMesDat = diaOpen.FileName 'ausgewählte Datei in pfad aufnehmen
            End If
        End If
        ' A cancelled dialog leaves strMesDat empty, so this check fails and nothing is written.
        ' No TestDAT run or key table unload happens on this path.
        If File.Exists(strMesDat) Then
            Dim pktDatei As String = Path.GetDirectoryName(strMesDat) & "\" & Path.GetFileNameWithoutExtension(strMesDat) & ".pkt.txt"
            Punktliste_Erstellen(pktDatei, strMesDat)
            DateiImEditorÖffnen(pktDatei)
        End If
    End Sub
#End Region
#End Region

    'Datei anzeigen/ausgeben
#Region "Datei anzeigen/ausgeben"

#Region "MDateiDat_Click"
    ''' <summary>
    ''' The display handlers below open files that earlier runs produced.
    ''' </summary>
    Private Sub MDateiDat_Click(sender As Object, e As EventArgs) Handles mDateiDat.Click, ToolStripButton5.Click
        DateiImEditorÖffnen(txtMessdatendatei.Text)
    End Sub
#End Region
#Region "MDateiLin_Click"
    Private Sub MDateiLin_Click(sender As Object, e As EventArgs) Handles mDateiLin.Click, ToolStripButton7.Click
        DateiImEditorÖffnen(txtLinienverlaufsdatei.Text)
    End Sub
#End Region
#Region "MDateiErr_Click"
    Private Sub MDateiErr_Click(sender As Object, e As EventArgs) Handles mDateiErr.Click, ToolStripButton9.Click
        ' Only the measurement file's existence is checked; the derived file name is built from it
        ' and passed on as is.
        If File.Exists(txtMessdatendatei.Text) Then
            DateiImEditorÖffnen(Path.GetDirectoryName(txtMessdatendatei.Text) & "\" &
                               Path.GetFileNameWithoutExtension(txtMessdatendatei.Text) & ".err.txt")
        End If
    End Sub
#End Region
#Region "MDateiTest_Click"
    Private Sub MDateiTest_Click(sender As Object, e As EventArgs) Handles mDateiTest.Click
        If File.Exists(txtMessdatendatei.Text) Then
            DateiImEditorÖffnen(Path.GetDirectoryName(txtMessdatendatei.Text) & "\" &
                               Path.GetFileNameWithoutExtension(txtMessdatendatei.Text) & ".tst.txt")
        End If
    End Sub
#End Region
#Region "MDateiHae_Click"
    Private Sub MDateiHae_Click(sender As Object, e As EventArgs) Handles mDateiHae.Click
        If File.Exists(txtMessdatendatei.Text) Then
            DateiImEditorÖffnen(Path.GetDirectoryName(txtMessdatendatei.Text) & "\" &
                               Path.GetFileNameWithoutExtension(txtMessdatendatei.Text) & ".hae.txt")
        End If
    End Sub
#End Region
#Region "MDateiRoh_Click"
    Private Sub MDateiRoh_Click(sender As Object, e As EventArgs) Handles mDateiRoh.Click
        If File.Exists(txtMessdatendatei.Text) Then
            DateiImEditorÖffnen(Path.GetDirectoryName(txtMessdatendatei.Text) & "\" &
                               Path.GetFileNameWithoutExtension(txtMessdatendatei.Text) & ".roh.txt")
        End If

    End Sub
#End Region
#Region "MDateiLvz_Click"
    Private Sub MDateiLvz_Click(sender As Object, e As EventArgs) Handles mDateiLvz.Click
        If File.Exists(txtMessdatendatei.Text) Then
            DateiImEditorÖffnen(Path.GetDirectoryName(txtMessdatendatei.Text) & "\" &
                               Path.GetFileNameWithoutExtension(txtMessdatendatei.Text) & ".lvz.txt")
        End If
    End Sub
#End Region

#Region "MDateiWoc_Click"
    Private Sub MDateiWoc_Click(sender As Object, e As EventArgs) Handles mDateiWoc.Click
        If File.Exists(txtMessdatendatei.Text) Then
            DateiImEditorÖffnen(Path.GetDirectoryName(txtMessdatendatei.Text) & "\" &
                               Path.GetFileNameWithoutExtension(txtMessdatendatei.Text) & ".wob.txt")
        End If
    End Sub
#End Region

#Region "MDateiPunktliste_Click"
    Private Sub MDateiPunktliste_Click(sender As Object, e As EventArgs) Handles mDateiPunktliste.Click
        If File.Exists(txtMessdatendatei.Text) Then
            DateiImEditorÖffnen(Path.GetDirectoryName(txtMessdatendatei.Text) & "\" &
                               Path.GetFileNameWithoutExtension(txtMessdatendatei.Text) & ".pkt.txt")
        End If
    End Sub
#End Region

#End Region

    'Extras
#Region "Extras"

#Region "MExtrasOptionen_Click"
    Private Sub MExtrasOptionen_Click(sender As Object, e As System.EventArgs) Handles mExtrasOptionen.Click
        ' Shows the options form modally through its default instance.
        FrmOptionen.ShowDialog()
    End Sub
#End Region

#End Region

    'Hilfe
#Region "Hilfe"
    Private Sub MHilfeInfo_Click(sender As Object, e As EventArgs) Handles mHilfeInfo.Click
        'Programminformation in MsgBox ausgeben
        MessageBox.Show("ZALVETIX" & vbCrLf & "Vorauswertung roher Nivellementdaten" & vbCrLf &
                        "Version " & Versionen.Versionsinfo & vbCrLf & vbCrLf & Chr(169) & " Musterbehörde Beispielstadt - Musteramt" _
                        & vbCrLf _
                        , "Zalvetix - Information",
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub MHilfeAnleitung_Click(sender As Object, e As EventArgs) Handles mHilfeAnleitung.Click
        ' The manual is expected as a PDF next to the executable and is opened with the system's
        ' default program.
        MitStandardprogrammÖffnen(Path.Combine(Application.StartupPath, "Zalvetix Anleitung.pdf"))
    End Sub

    Private Sub MHilfeWebseite_Click(sender As Object, e As EventArgs) Handles mHilfeWebseite.Click
        ' Opens the website address from Versionen with the default program.
        MitStandardprogrammÖffnen(Versionen.Webseite)
    End Sub

    Private Sub AufNeueVersionPrüfenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AufNeueVersionPrüfenToolStripMenuItem.Click
        Versionen.AufNeueVersionPrüfenMenu()
    End Sub

#End Region

    'Verzeichnis selection
#Region "Verzeichnis selection"
    Private Sub CmdBrowseVerzeichnis_Click(sender As Object, e As EventArgs) Handles cmdBrowseVerzeichnis.Click
        ' The text box changes only when the dialog is confirmed, and that change triggers the
        ' color check below.
        If diaDire.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            txtVerzeichnis.Text = diaDire.SelectedPath
        End If
    End Sub

    Private Sub TxtVerzeichnis_TextChanged(sender As Object, e As EventArgs) Handles txtVerzeichnis.TextChanged
        ' The box turns light yellow while the typed text is not an existing directory and white
        ' once it is.
        If Directory.Exists(txtVerzeichnis.Text) Then
            txtVerzeichnis.BackColor = Color.White
        Else
            txtVerzeichnis.BackColor = Color.LightYellow
        End If
    End Sub

    ''' <summary>
    ''' Fills the error-limit combo box with the values that belong to the selected country.
    ''' </summary>
    Private Sub CmbLand_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbLand.SelectedValueChanged
        'Feldnamen des im ComboBoxLand ausgewählten Landes erhalten
        'Einträge in das ComboBoxFeldname füllen

        Dim LAND As String = Space$(255)
        Dim Liste As List(Of String) = New List(Of String)
        Dim anzahl As Integer
        Dim eintrag As Integer
        LAND = cmbLand.Text
        ' Commatext splits the country text at commas into Liste. Liste(0), the leading country
        ' number, is what GetOrdnungenLand is given.
        anzahl = Commatext(LAND, ",", Liste)

        ' LAND is reset to a buffer of 255 spaces before GetOrdnungenLand, and its result is split
        ' again into Liste.
        LAND = Space$(255)
        'Ausgewählte Fehlergrenzen in ComboBoxFehlergrenze schreiben
        GetOrdnungenLand(CInt(Liste(0)), LAND, anzahl)
        anzahl = Commatext(LAND, ",", Liste)

        ' The first entry of the second list is dropped, so only the remaining entries become
        ' selectable error limits.
        Liste.RemoveAt(0)
        cmbFehlergrenzeSchleife.Items.Clear()
        ' Because eintrag is declared As Integer, each string entry is converted to a number, and
        ' the items are added as integers.
        For Each eintrag In Liste
            cmbFehlergrenzeSchleife.Items.Add(eintrag)
        Next
        ' Preselecting the first limit makes sure cmbFehlergrenzeSchleife.Text holds a value when
        ' MBearbeitenLvz_Click converts it.
        cmbFehlergrenzeSchleife.SelectedIndex = 0
    End Sub
#End Region

#End Region
End Class
