''' <summary>
''' Checks the Extras and Help paths: the version comparison, the options dialog and the two Help
''' entries. VersionVergleichen reads the version file under the given base URI. It returns 1 for a
''' newer version (1.2 here), 0 when the file equals Versionsnummer and -1 when nothing answers, and
''' it hands the version read back in neueste without its line feed. The options test changes the
''' ini that NeuerOrdner wrote through the dialog's OK button and reads it back through gOptionen.
''' The Help tests dispose the form and then read xdg-open.txt; XdgOpenArgument waits for that file
''' because the script in PATH runs as its own process.
''' </summary>
Public Class ExtrasTests

    ''' <summary>
    ''' The comparison behind UpdateCheck and AufNeueVersionPrüfenMenu against a version file as
    ''' the stand-in serves it.
    ''' </summary>
    <Fact>
    Public Sub VersionsvergleichMitDerWebseite()
        Dim ordner = NeuerOrdner()
        Dim neueste As String = ""
        File.WriteAllText(Path.Combine(ordner, "version.txt"), "1.2" & vbLf)
        Assert.Equal(1, Versionen.VersionVergleichen(New Uri(ordner & "/").AbsoluteUri, neueste))
        Assert.Equal("1.2", neueste)
        File.WriteAllText(Path.Combine(ordner, "version.txt"), Versionen.Versionsnummer)
        Assert.Equal(0, Versionen.VersionVergleichen(New Uri(ordner & "/").AbsoluteUri, neueste))
        Assert.Equal(-1, Versionen.VersionVergleichen("http://127.0.0.1:1/", neueste))
    End Sub

    <Fact>
    Public Sub OptionenWerdenInDerInidateiGehalten()
        Dim ordner = NeuerOrdner()
        gOptionen.Read()
        Using o As New FrmOptionen()
            o.Show()
            Assert.Equal("/bin/true", o.txtEditor.Text)
            o.txtEditor.Text = "/usr/bin/mousepad"
            o.ChkUpdateprüfung.Checked = False
            o.cmdOk.PerformClick()
        End Using
        gOptionen.Editor = ""
        gOptionen.Read()
        Assert.Equal("/usr/bin/mousepad", gOptionen.Editor)
        Assert.False(gOptionen.Versionsprüfung)
        Assert.Equal(Path.Combine(ordner, "schluessel.txt"), gOptionen.Schlüsseldatei)
        Assert.Contains("Editor=/usr/bin/mousepad", File.ReadAllLines(Inidatei(ordner)))
    End Sub

    ''' <summary>
    ''' Hilfe - Anleitung hands the manual beside the program to xdg-open.
    ''' </summary>
    <Fact>
    Public Sub AnleitungGehtAnXdgOpen()
        Dim ordner = NeuerOrdner()
        Using f = Hauptfenster()
            f.mHilfeAnleitung.PerformClick()
        End Using
        Dim anleitung = XdgOpenArgument(ordner)
        Assert.Equal(Path.Combine(Path.GetDirectoryName(GetType(FrmMain).Assembly.Location), "Zalvetix Anleitung.pdf"), anleitung)
        Assert.True(File.Exists(anleitung))
    End Sub

    <Fact>
    Public Sub WebseiteGehtAnXdgOpen()
        Dim ordner = NeuerOrdner()
        Using f = Hauptfenster()
            f.mHilfeWebseite.PerformClick()
        End Using
        Assert.Equal("http://127.0.0.1:1/", XdgOpenArgument(ordner))
    End Sub

End Class
