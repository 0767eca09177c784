''' <summary>
''' Options dialog for the editor path, the key file path and the update-check flag, all held in the
''' shared gOptionen object. When shown, it copies those values into the controls, and the
''' TextChanged handlers colour each path box light yellow while its file does not exist. OK writes
''' the controls back, calls gOptionen.Save and closes; Cancel or Escape closes without saving. A
''' changed key file makes OK end the application after saving, because the key table has to be read
''' in again on restart.
''' </summary>
Public Class FrmOptionen

    Private Sub FrmOptionen_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        With gOptionen
            ' Setting Text here fires the TextChanged handlers, so stored paths that no longer
            ' exist show up yellow as soon as the form opens.
            txtEditor.Text = .Editor
            txtSchluesseldatei.Text = .Schlüsseldatei
            ChkUpdateprüfung.Checked = .Versionsprüfung
        End With
    End Sub

    Private Sub CmdAbbrechen_Click(sender As Object, e As EventArgs) Handles cmdAbbrechen.Click
        Close()
    End Sub

    Private Sub CmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' A missing key file is reset to the stored value, so the comparison below sees no change
        ' and the application does not exit.
        If Not System.IO.File.Exists(txtSchluesseldatei.Text) Then
            MessageBox.Show("Die angegebene Schlüsseldatei existiert nicht!" & vbCrLf &
                            "Die Änderung wird zurückgesetzt!", "Die Schlüsseltabelle wurde in den Zalvetix-Optionen geändert",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtSchluesseldatei.Text = gOptionen.Schlüsseldatei
        End If

        Dim beenden As Boolean
        ' Equals is case-sensitive, so a path that differs only in letter case still counts as a
        ' change and triggers the exit.
        If Not gOptionen.Schlüsseldatei.Equals(txtSchluesseldatei.Text) Then
            MessageBox.Show("Zalvetix wird beendet und muss neu gestartet werden, " &
                                "damit die geänderte Schlüsseltabelle neu eingelesen werden kann.",
                            "Die Schlüsseltabelle wurde in den Zalvetix-Optionen geändert",
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            beenden = True
        End If

        gOptionen.Editor = txtEditor.Text
        gOptionen.Schlüsseldatei = txtSchluesseldatei.Text
        gOptionen.Versionsprüfung = ChkUpdateprüfung.Checked
        ' Save runs before Close and Application.Exit, so the new key file path is stored for the
        ' next start.
        gOptionen.Save()
        Close()
        If beenden Then Application.Exit()
    End Sub

    Private Sub FrmOptionen_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Escape has the same effect as Cancel; nothing is written back.
        If e.KeyValue = Keys.Escape Then
            Close()
        End If
    End Sub

    Private Sub CmdBrowseSchluesseldatei_Click(sender As Object, e As EventArgs) Handles cmdBrowseSchluesseldatei.Click
        Dim dateiDialog As OpenFileDialog = New OpenFileDialog()

        ' With no FilterIndex set, the first entry (*.txt) is preselected.
        dateiDialog.Filter = "Schlüsselauszug (*.txt)|*.txt|" &
                             "Schlüsseldatei (*.dat)|*.dat|" &
                             "Schlüsseldatenbank (*.accdb)|*.accdb|" &
                             "Alle Dateien (*.*)|*.*"
        dateiDialog.RestoreDirectory = True
        dateiDialog.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments

        If dateiDialog.ShowDialog() = DialogResult.OK Then
            txtSchluesseldatei.Text = dateiDialog.FileName
        End If
        dateiDialog = Nothing
    End Sub

    Private Sub TxtSchluesseldatei_TextChanged(sender As Object, e As EventArgs) Handles txtSchluesseldatei.TextChanged
        ' This runs on every text change, including typing, so the colour tracks whether the path
        ' currently points to an existing file.
        If System.IO.File.Exists(txtSchluesseldatei.Text) Then txtSchluesseldatei.BackColor = Color.White Else txtSchluesseldatei.BackColor = Color.LightYellow
    End Sub

    Private Sub CmdBrowseEditor_Click(sender As Object, e As EventArgs) Handles cmdBrowseEditor.Click

        Dim dateiDialog As OpenFileDialog = New OpenFileDialog()

        dateiDialog.Filter = "Editor (*.exe)|*.exe|Alle Dateien (*.*)|*.*"
        dateiDialog.FilterIndex = 0
        dateiDialog.RestoreDirectory = True
        dateiDialog.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.ProgramFiles

        If dateiDialog.ShowDialog() = DialogResult.OK Then
            txtEditor.Text = dateiDialog.FileName
        End If
        dateiDialog = Nothing
    End Sub

    Private Sub TxtEditor_TextChanged(sender As Object, e As EventArgs) Handles txtEditor.TextChanged
        ' Same check for the editor path; unlike the key file, OK saves it even if the file does
        ' not exist.
        If System.IO.File.Exists(txtEditor.Text) Then txtEditor.BackColor = Color.White Else txtEditor.BackColor = Color.LightYellow
    End Sub
End Class
