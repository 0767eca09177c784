''' <summary>
''' The report jobs on one FrmMain with the key table read as at start; each writes into the
''' test's folder.
''' </summary>
Public Class BerichtTests
    Implements IDisposable

    ''' <summary>
    ''' Each instance gets a fresh folder with the sample files, and xUnit makes a new instance for
    ''' each test, so the outputs of two tests never mix. This field is declared before f, so its
    ''' initializer runs first and the form starts with this folder's Zalvetix.ini already in place.
    ''' </summary>
    Private ReadOnly ordner As String = NeuerOrdner()
    ''' <summary>
    ''' Hauptfenster shows the form and lets it handle its pending events, so the key table is
    ''' loaded before the first job; every job in a test then runs on this same form.
    ''' </summary>
    Private ReadOnly f As FrmMain = Hauptfenster()

    Private Function Datei(name As String) As String
        Return Path.Combine(ordner, name)
    End Function

    Private Function Zeilen(name As String) As String()
        Return File.ReadAllLines(Datei(name))
    End Function

    ''' <summary>
    ''' xUnit calls this after each test, so each test's form is closed and released.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        f.Dispose()
    End Sub

    <Fact>
    Public Sub DatentestFindetKopfdatenfehler()
        ' A clean file gives 0 and no test file at all, so a test file exists only when something
        ' was reported.
        Assert.Equal(0, f.TestDAT(Datei("a.tst.txt"), Datei("nivnetz_2024.dat"), Datei("schluessel.txt")))
        Assert.False(File.Exists(Datei("a.tst.txt")))

        ' A faulty header gives -1. Each finding is one line: the run named by its start and end
        ' point, then the message. The last finding counts four connections at a point whose code
        ' ends in -8.
        Assert.Equal(-1, f.TestDAT(Datei("b.tst.txt"), Datei("fehler_header.dat"), Datei("schluessel.txt")))
        Dim fehler = Zeilen("b.tst.txt")
        Assert.Contains("3512-0-00101-0 - 3512-0-00102-0: Versionskennung ungültig. Headereingabe prüfen!", fehler)
        Assert.Contains("3512-0-00103-0 - 3512-0-00102-0: Beobachter ungültig. Headereingabe prüfen!", fehler)
        Assert.Contains("3512-0-00104-0 - 3512-0-00105-0: Lufttemperatur ungültig. Headereingabe prüfen!", fehler)
        Assert.Contains("3512-0-00110-8 - 3512-0-00102-0: Der 8er Hilfspunkt in dieser Strecke hat zu viele Verbindungen = 4", fehler)
    End Sub

    <Fact>
    Public Sub LinienverlaufsdatentestFindetVerlaufsfehler()
        ' The sample line course passes with 0.
        Assert.Equal(0, f.TestLIN(Datei("a.err.txt"), Datei("nivnetz_2024.lin")))
        ' Anführungszeichen um das letzte Feld gehören nicht zum Wert.
        File.WriteAllLines(Datei("zitat.lin"), {"3512-0-00101-0,1,101235,1998,""100"""})
        Assert.Equal(0, f.TestLIN(Datei("c.err.txt"), Datei("zitat.lin")))

        ' Each finding starts with the point code; for a field error, a comma and the offending
        ' value follow. The message comes last.
        Assert.Equal(-1, f.TestLIN(Datei("b.err.txt"), Datei("fehler_verlauf.lin")))
        Dim fehler = Zeilen("b.err.txt")
        Assert.Contains("3512-0-00104-0,12: Die An-/ Abschlußhöhenkennung beinhaltet einen falschen Eintrag.", fehler)
        Assert.Contains("3512-0-00105-0,S: Einem 7er Hilfpunkt muss zwingend ein 8er Hilfpunkt vorangehen.", fehler)
        Assert.Contains("3512-0-00110-0: Der Lagestatus ist falsch.", fehler)
        Assert.Contains("3512-0-00111-0: Das Messungsdatum der Strecken (frühester Zeitpunkt) ist falsch.", fehler)
    End Sub

    <Fact>
    Public Sub Headerdatenliste()
        ' The header list puts the job numbers of all runs on one line, gives the temperature as a
        ' range and lists each observer with a measuring period.
        Assert.Equal(0, f.Headerdaten(Datei("a.hae.txt"), Datei("nivnetz_2024.dat"), Datei("schluessel.txt")))
        Dim liste = Zeilen("a.hae.txt")
        Assert.Contains("Arbeitsnummer(n):              20240017  20240018", liste)
        Assert.Contains("Temperatur (Invarband):        -2 bis 14 Grad Celsius", liste)
        Assert.Contains("Beobachter:                    0012 = Schmidt, Petra (Katasteramt Musterstadt)", liste)
        Assert.Contains("                               Öztürk, Deniz = 13.03.2024 bis 20.03.2024", liste)
    End Sub

    <Fact>
    Public Sub Datenzusammenstellung()
        ' The figures 1 and "ML" pick the error limits of the first authority entry, which
        ' StartTests shows as 1,ML,Musterland. The result 0 means the list was made.
        Assert.Equal(0, f.Rohdatenliste(Datei("a.err.txt"), Datei("a.roh.txt"), Datei("nivnetz_2024.dat"), Datei("schluessel.txt"), 1, "ML"))
        Dim liste = Zeilen("a.roh.txt")
        Assert.Equal("Zalvetix (1.0) - Rohdatenzusammenstellung", liste(1))
        Assert.Contains("3512-0-00101-0  3512-0-00102-0    2,22204  560   2                    11032024 0730  2  -2 0007 0001 0001   1001", liste)
        ' A forward and back pair is printed as one line and its verdict goes on the line below,
        ' so the exceedance note is looked up at the pair's index plus one.
        Dim paar = Array.IndexOf(liste, "                                  0,00450  710   2    45   -27   27")
        Assert.Equal("Fehlergrenze überschritten", liste(paar + 1))
        ' In the totals, 13 runs make 6,474 eKm, and the mean error per kilometre comes from the 5
        ' pairs found.
        Assert.Contains("   13 Strecken = 6,474 eKm", liste)
        Assert.Contains(" 1,42 Mittlerer Kilometerfehler Ss (mm/Km) aus 5 Streckenpaaren", liste)
        Assert.Contains("3512-0-00105-0 -> 3612-0-00106-0 2. Messung fehlt", Zeilen("a.err.txt"))
    End Sub

    <Fact>
    Public Sub Linienverzeichnis()
        ' The last argument is the order for the loop limits, here 2, which the limit line below
        ' names as "2. Ord.".
        Assert.Equal(0, f.Linienverzeichnis(Datei("a.lvz.txt"), Datei("nivnetz_2024.dat"), Datei("nivnetz_2024.lin"), Datei("schluessel.txt"), 1, "ML", 2))
        Dim liste = Zeilen("a.lvz.txt").Select(Function(z) z.TrimEnd).ToList
        Assert.Contains("  Nivellementlinie 1001: NivP Kirche Süd (3512-0-00101-0) bis Brücke Mühlenbach (3512-0-00104-0)", liste)
        Assert.Contains("3512-0-00102-0  --------------------------------------------------------------    103,457", liste)
        Assert.Contains("3512-0-00104-0  --------------------------------------------------------------    102,878    -2  (2005)  100", liste)
        ' Where a loop closes, the closing height and the misclosure in mm follow the point. The
        ' next line gives the permitted range for that order and loop length.
        Assert.Contains("3512-0-00104-0  ----------------------------------- Schleifenende Abschlußhöhe    102,880   0,7", liste)
        Assert.Contains("                Zulässiger Schleifenwiderspruch 2. Ord. 1,5 Km -4,8 bis 4,8 mm", liste)
        ' Der Kontrolllauf ist verwendet, nur der Abbruch bleibt übrig.
        Dim nicht = liste.IndexOf("Nicht verwendete Strecke(n):")
        ' Taking two lines after the heading checks that the aborted run is the only unused one
        ' and that the block then ends with an empty line.
        Assert.Equal({"3512-0-00105-0  3612-0-00106-0  Abbruch", ""}, liste.Skip(nicht + 1).Take(2))
        Assert.Contains("- davon Kontrollmessungen...........:   0,560 eKm     1 Strecken", liste)
        Assert.Contains("Messung nach Linienverlauf..........:   6,294 eKm    12 Strecken", liste)
        ' One of the 5 pairs exceeds its limit, so 1 / 5 = 20,0 %.
        Assert.Contains("Grenzwertüberschreitung(en).........:       1 Streckenpaar(e) = 20,0 %", liste)
    End Sub

    ''' <summary>
    ''' A rough-check run ends at a point without a reference height.
    ''' </summary>
    <Fact>
    Public Sub UeberschlagOhneBezugshoehe()
        Dim z = File.ReadAllLines(Datei("nivnetz_2024.dat"))
        ' The sixth line of the sample file holds the measurement-type field of the first run,
        ' which ends at 3512-0-00102-0. Setting it to 3 turns that run into a rough check.
        z(5) = z(5).Replace("Art_Msg            2", "Art_Msg            3")
        File.WriteAllLines(Datei("ueb.dat"), z)
        Assert.Equal(0, f.Linienverzeichnis(Datei("ueb.lvz.txt"), Datei("ueb.dat"), Datei("nivnetz_2024.lin"), Datei("schluessel.txt"), 1, "ML", 2))
        ' The job still returns 0 and marks the line of that end point with Überschlag.
        Assert.Contains(Zeilen("ueb.lvz.txt"), Function(l) l.StartsWith("3512-0-00102-0  ----") And l.Contains(" Überschlag"))
    End Sub

    <Fact>
    Public Sub Wochenbericht()
        Assert.Equal(0, f.Wochenbericht(Datei("a.wob.txt"), Datei("nivnetz_2024.dat"), Datei("schluessel.txt")))
        Dim liste = Zeilen("a.wob.txt")
        ' Each measuring day gets one line with its weekday and date. The totals below agree with
        ' the Datenzusammenstellung: 13 runs, 6,474 eKm shown as 6,47, and Ss 1,42.
        Assert.Contains("MO  11.03.2024  03..98  04..06     16      2      1,10      0,00      0,48", liste)
        Assert.Contains("DI  19.03.2024  07..11  05..06     18      3      1,19      0,18", liste)
        Assert.Contains("Summen/Ss                          56      7      3,98      0,00      0,67", liste)
        Assert.Contains("Summen/Ss aller Messungen          94     13      6,47      0,18      1,42", liste)
    End Sub

    <Fact>
    Public Sub Punktliste()
        Assert.Equal(0, f.Punktliste_Erstellen(Datei("a.pkt.txt"), Datei("nivnetz_2024.dat")))
        ' Each point gets one line with the dashes and the last digit group removed, so
        ' 3512-0-00101-0 becomes 3512000101.
        Assert.Equal({"3512000101", "3512000102", "3512000103", "3512000104", "3512000105", "3612000106"}, Zeilen("a.pkt.txt"))
    End Sub

    <Fact>
    Public Sub FehlendeDateienBrechenAb()
        ' A missing data file ends the job with -1 and a message in the error file.
        Assert.Equal(-1, f.TestDAT(Datei("a.err.txt"), Datei("fehlt.dat"), Datei("schluessel.txt")))
        Assert.Contains("Datendatei nicht gefunden. Abbruch.", Zeilen("a.err.txt"))
        Assert.Equal(-1, f.Linienverzeichnis(Datei("b.err.txt"), Datei("nivnetz_2024.dat"), Datei("nivnetz_2024.lin"), Datei("fehlt.txt"), 1, "ML", 2))
        Assert.Contains("Schlüsseldatei nicht gefunden. Abbruch.", Zeilen("b.err.txt"))
        File.WriteAllText(Datei("leer.dat"), "")
        ' With an empty data file, the message goes into the report file itself, here c.wob.txt.
        Assert.Equal(-1, f.Wochenbericht(Datei("c.wob.txt"), Datei("leer.dat"), Datei("schluessel.txt")))
        Assert.Contains("Keine Strecken in der Datendatei. Abbruch.", Zeilen("c.wob.txt"))
    End Sub

    <Fact>
    Public Sub UnbekannteFehlergrenzen()
        ' Beispielstadt kennt die 3. Ordnung nicht, Stelle 9 gibt es nicht.
        f.Rohdatenliste(Datei("a.err.txt"), Datei("a.roh.txt"), Datei("nivnetz_2024.dat"), Datei("schluessel.txt"), 2, "BS")
        ' The results are not checked here; the list is still written and carries the unknown
        ' limit as a line of its own.
        Assert.Contains("Fehlergrenze (Ordnung) unbekannt", Zeilen("a.roh.txt"))
        f.Rohdatenliste(Datei("b.err.txt"), Datei("b.roh.txt"), Datei("nivnetz_2024.dat"), Datei("schluessel.txt"), 9, "XX")
        Assert.Contains("Fehlergrenze (Stelle) unbekannt", Zeilen("b.roh.txt"))
        f.Linienverzeichnis(Datei("c.lvz.txt"), Datei("nivnetz_2024.dat"), Datei("nivnetz_2024.lin"), Datei("schluessel.txt"), 2, "BS", 3)
        ' For the loop limits, an order the authority lacks shows up in the limit line itself.
        Assert.Contains(Zeilen("c.lvz.txt"), Function(z) z.StartsWith("                Zulässiger Schleifenwiderspruch 3. Ord. ist nicht definiert"))
    End Sub

    ''' <summary>
    ''' A job starts from the file it is given, not from what the previous job left in dliste.
    ''' </summary>
    <Fact>
    Public Sub ZweiJobsHintereinander()
        ' The first job fails on its file, and then a clean file on the same form gives 0, so the
        ' first job's findings do not carry over.
        Assert.Equal(-1, f.TestDAT(Datei("a.tst.txt"), Datei("fehler_header.dat"), Datei("schluessel.txt")))
        Assert.Equal(0, f.TestDAT(Datei("b.tst.txt"), Datei("nivnetz_2024.dat"), Datei("schluessel.txt")))
        f.Headerdaten(Datei("c.hae.txt"), Datei("nachmessung_2024.dat"), Datei("schluessel.txt"))
        ' Only the new file's job number appears, none from the runs read before.
        Assert.Contains("Arbeitsnummer(n):              20240031", Zeilen("c.hae.txt"))
    End Sub

End Class
