''' <summary>
''' Checks the main form right after start and the path the key table takes through the library.
''' After Hauptfenster, the title carries the version info, cmbLand lists both authorities, the
''' private sliste (read through Feld) holds the key table and the status shows Bereit. The second
''' test turns the key text file into a table file: each " -99" line starts the next section, lines
''' starting with * are skipped, the index comes from columns 0-3 and the text from column 5. Once
''' the ini points at that file, a new form must hold the same sections and texts that Schltab_Load
''' gives for the text file.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartLiestStellenUndSchluesseltabelle()
        NeuerOrdner()
        Using f = Hauptfenster()
            Assert.Equal("Zalvetix  " & Versionen.Versionsinfo, f.Text)
            Assert.Equal({"1,ML,Musterland", "2,BS,Beispielstadt"}, f.cmbLand.Items.Cast(Of String).Select(Function(s) s.Trim))
            Assert.NotEmpty(Feld(Of List(Of TSchltab))(f, "sliste"))
            Assert.Equal("Bereit", f.sta.Items(0).Text)
            For Each knopf In {f.cmdBrowseVerzeichnis, f.cmdBrowseMessdatendatei, f.cmdBrowseLinienverlaufsdatei}
                Assert.True(f.ClientRectangle.Contains(knopf.Bounds), knopf.Name & " " & knopf.Bounds.ToString())
            Next
        End Using
    End Sub

    ''' <summary>
    ''' The key database (.accdb) is read through SchluesseldateiLib; the stand-in's table file is
    ''' made here from the key text file.
    ''' </summary>
    <Fact>
    Public Sub SchluesseldatenbankWirdUeberDieBibliothekGelesen()
        Dim ordner = NeuerOrdner()
        Dim tabelle As New List(Of String)
        Dim abschnitt As Integer = 0
        For Each zeile In File.ReadAllLines(Path.Combine(ordner, "schluessel.txt"))
            If zeile.StartsWith(" -99") Then
                abschnitt += 1
            ElseIf Not zeile.StartsWith("*") Then
                tabelle.Add(abschnitt & ";" & zeile.Substring(0, 4).Trim & ";" & zeile.Substring(5).TrimEnd)
            End If
        Next
        Dim accdb = Path.Combine(ordner, "schluessel.accdb")
        File.WriteAllLines(accdb, tabelle)
        Dim erwartet As New List(Of TSchltab)
        Using f = Hauptfenster()
            f.Schltab_Load(New List(Of String), Path.Combine(ordner, "schluessel.txt"), erwartet)
        End Using
        File.WriteAllText(Inidatei(ordner), "[Optionen]" & vbLf & "Schluesseldatei=" & accdb & vbLf & "Webseite=http://127.0.0.1:1/")

        Using f = Hauptfenster()
            Dim sliste = Feld(Of List(Of TSchltab))(f, "sliste")
            Assert.Equal(erwartet.Select(Function(s) s.abschnitt & s.text.TrimEnd), sliste.Select(Function(s) s.abschnitt & s.text.TrimEnd))
            Assert.Equal("Bereit", f.sta.Items(0).Text)
        End Using
    End Sub

End Class
