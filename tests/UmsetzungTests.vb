''' <summary>
''' Covers the way from an instrument raw file to a job file. FrmUniform converts a raw file into a
''' day file, Strecken_Load reads it back, and FrmZuordnung sorts its runs into one file per job
''' number in a target folder. Tagesdatei makes the day file for the assignment tests by calling the
''' NA3000 converter directly and writing out its lines. The other tests alter sample files line by
''' line and check the findings that each converter or the assignment puts into fliste.
''' </summary>
Public Class UmsetzungTests

    ''' <summary>
    ''' Datenumsetzung as the form runs it: each format's branch writes the day file that
    ''' Strecken_Load reads back.
    ''' </summary>
    <Theory>
    <InlineData("Leica NA3000", "na3000.gsi", 113100)>
    <InlineData("Leica NA3003", "na3003.gsi", 113120)>
    <InlineData("Leica DNA03 / LS15", "dna03.gsi", 113118)>
    <InlineData("Zeiss M5", "zeiss_m5.dat", 113118)>
    <InlineData("Zeiss Rec500", "zeiss_rec500.dat", 113118)>
    Public Sub RohdateiWirdTagesdatei(format As String, rohdatei As String, r1 As Long)
        Dim ordner = NeuerOrdner()
        Dim tagesdatei As String
        Using u As New FrmUniform()
            u.Show()
            u.cmbQuelldateiFormat.SelectedItem = format
            u.txtQuelldatei.Text = Path.Combine(ordner, rohdatei)
            ' The target name is taken from the form after the source is set, before Start and
            ' before the form is disposed.
            tagesdatei = u.txtZieldatei.Text
            u.cmdStart.PerformClick()
        End Using
        ' No .tag.err.txt file may appear beside the raw file for any format.
        Assert.False(File.Exists(Path.Combine(ordner, Path.GetFileNameWithoutExtension(rohdatei) & ".tag.err.txt")))
        ' Die Rohdatei ist wieder frei.
        File.Open(Path.Combine(ordner, rohdatei), FileMode.Open, FileAccess.ReadWrite, FileShare.None).Dispose()

        Dim fliste As New List(Of String), dliste As New List(Of TStrecke)
        Using f As New FrmMain()
            ' The day file is read back with FrmMain's loader. Every format must give the same
            ' three runs with 4, 4 and 3 set-ups, observer 42 and the same date; only the first
            ' staff reading, the theory's r1, differs.
            f.Strecken_Load(fliste, tagesdatei, dliste)
        End Using
        Assert.Empty(fliste)
        Assert.Equal({"3552-1-00123-0 3552-1-00124-0", "3552-1-00124-0 3552-1-00123-0", "3552-1-00124-0 3552-1-00131-0"},
                     dliste.Select(Function(s) s.apkz & " " & s.epkz))
        Assert.All(dliste, Sub(s) Assert.Equal("15042024 42", s.datumstr & " " & s.beobachter))
        Assert.Equal({4, 4, 3}, dliste.Select(Function(s) s.stand.Count))
        Assert.Equal(r1, dliste(0).stand(0).r1)
    End Sub

    Private Shared Function Tagesdatei(ordner As String) As String
        Dim fliste As New List(Of String), dliste As New List(Of String)
        ' This calls the Shared NA3000 converter without a form: dliste gets the day file's lines
        ' and fliste any findings, and the lines are then written to na3000.tag.txt.
        FrmUniform.Datei_Leica_NA3000(fliste, dliste, Path.Combine(ordner, "na3000.gsi"))
        Dim datei = Path.Combine(ordner, "na3000.tag.txt")
        File.WriteAllLines(datei, dliste)
        Return datei
    End Function

    ''' <summary>
    ''' Datenzuordnung writes one file a job into the target folder; a second run of the same day
    ''' file finds every run there already.
    ''' </summary>
    <Fact>
    Public Sub ZuordnungNachArbeitsnummerMitDoppeltest()
        Dim ordner = NeuerOrdner()
        Dim ziel = Directory.CreateDirectory(Path.Combine(ordner, "arbeiten")).FullName
        Dim tag = Tagesdatei(ordner)
        Dim fliste As New List(Of String)
        Dim summe, hinzu, nicht As Integer

        ' The day file holds 3 runs. Two go into 20240017.dat and one into 20240018.dat, counted
        ' by the lines starting with Version, one per run header.
        FrmZuordnung.Datei_Zuordnung(fliste, tag, ziel, summe, hinzu, nicht)
        Assert.Empty(fliste)
        Assert.Equal({3, 3, 0}, {summe, hinzu, nicht})
        Assert.Equal(2, File.ReadAllLines(Path.Combine(ziel, "20240017.dat")).Count(Function(z) z.StartsWith("Version")))
        Assert.Equal(1, File.ReadAllLines(Path.Combine(ziel, "20240018.dat")).Count(Function(z) z.StartsWith("Version")))

        ' Run again on the same target, all 3 runs are found there already. fliste was empty after
        ' the first call, so all 3 messages come from this one.
        FrmZuordnung.Datei_Zuordnung(fliste, tag, ziel, summe, hinzu, nicht)
        Assert.Equal({3, 0, 3}, {summe, hinzu, nicht})
        Assert.Equal(3, fliste.Where(Function(z) z.EndsWith(": Bereits in der Zieldatei vorhanden.")).Count)
    End Sub

    ''' <summary>
    ''' A run of another observer at the same time is no duplicate, a keyword without a value does
    ''' not stop the assignment, and a job file that cannot be written makes it fail.
    ''' </summary>
    <Fact>
    Public Sub ZuordnungUnvollstaendigerStrecken()
        Dim ordner = NeuerOrdner()
        Dim ziel = Directory.CreateDirectory(Path.Combine(ordner, "arbeiten")).FullName
        Dim tag = Tagesdatei(ordner)
        Dim zeilen = File.ReadAllLines(tag)
        ' These are the indices of the Linie(S) lines, one per run, which hold the observer number
        ' 0042 here.
        Dim linien = Enumerable.Range(0, zeilen.Length).Where(Function(i) zeilen(i).StartsWith("Linie(S)")).ToArray
        Dim fliste As New List(Of String)
        Dim summe, hinzu, nicht As Integer

        ' Strecke 2 von Beobachter 43, Strecke 3 ohne Wert nach "Beob"
        Dim anders = zeilen.ToArray
        anders(linien(1)) = anders(linien(1)).Replace("0042", "0043")
        anders(linien(2)) = anders(linien(2)).Replace("0042", "")
        File.WriteAllLines(Path.Combine(ordner, "anders.txt"), anders)
        ' The target folder is still empty, so all three changed runs are added.
        Assert.Equal(0, FrmZuordnung.Datei_Zuordnung(fliste, Path.Combine(ordner, "anders.txt"), ziel, summe, hinzu, nicht))
        Assert.Equal({3, 3, 0}, {summe, hinzu, nicht})

        ' Now the original file goes in. Run 1 is identical and is the one not added; run 2
        ' differs by observer and run 3 by its observer value, so both are added: 3, 2, 1.
        Assert.Equal(0, FrmZuordnung.Datei_Zuordnung(fliste, tag, ziel, summe, hinzu, nicht))
        Assert.Equal({3, 2, 1}, {summe, hinzu, nicht})

        Dim gesperrt = Directory.CreateDirectory(Path.Combine(ordner, "gesperrt")).FullName
        ' A folder named like the job file 20240018.dat blocks writing that file, so the
        ' assignment returns -1 and reports the run. fliste is cleared first so that only this
        ' call's lines are checked.
        Directory.CreateDirectory(Path.Combine(gesperrt, "20240018.dat"))
        fliste.Clear()
        Assert.Equal(-1, FrmZuordnung.Datei_Zuordnung(fliste, tag, gesperrt, summe, hinzu, nicht))
        Assert.Contains(fliste, Function(z) z.EndsWith(": Fehler bei der Zuordnung."))
    End Sub

    <Fact>
    Public Sub UnbrauchbareKopfdatenWerdenGemeldet()
        Dim ordner = NeuerOrdner()
        Dim roh = File.ReadAllLines(Path.Combine(ordner, "na3000.gsi"))
        Dim fliste As New List(Of String), dliste As New List(Of String)

        ' Ohne Kopfzeile 6 ist die Ablesefolge unbekannt, wenn die Ablesungen kommen.
        File.WriteAllLines(Path.Combine(ordner, "ohne6.gsi"), roh.Where(Function(z) Not z.Contains("42....+06")))
        FrmUniform.Datei_Leica_NA3000(fliste, dliste, Path.Combine(ordner, "ohne6.gsi"))
        Assert.Contains(fliste, Function(z) z.EndsWith(": Ablesefolge ist unbekannt oder wird nicht (mehr) unterstützt!"))

        fliste.Clear()
        ' Header number 12 is turned into 13 in every line, and the converter rejects 13 as an
        ' invalid header number.
        File.WriteAllLines(Path.Combine(ordner, "kopf13.gsi"), roh.Select(Function(z) z.Replace("42....+12", "42....+13")))
        FrmUniform.Datei_Leica_NA3000(fliste, dliste, Path.Combine(ordner, "kopf13.gsi"))
        Assert.Contains(fliste, Function(z) z.EndsWith(": Headernummer 13 ungültig. Headereingabe prüfen!"))
    End Sub

    <Fact>
    Public Sub LeerzeileInDna03()
        Dim ordner = NeuerOrdner()
        Dim roh = File.ReadAllLines(Path.Combine(ordner, "dna03.gsi")).ToList
        ' A blank second line must be passed over: the result is 0, there are no findings, and the
        ' day file still has three run headers.
        roh.Insert(1, "")
        File.WriteAllLines(Path.Combine(ordner, "leer.gsi"), roh)
        Dim fliste As New List(Of String), dliste As New List(Of String)
        Assert.Equal(0, FrmUniform.Datei_Leica_DNA03(fliste, dliste, Path.Combine(ordner, "leer.gsi")))
        Assert.Empty(fliste)
        Assert.Equal(3, dliste.Where(Function(z) z.StartsWith("Version")).Count)
    End Sub

End Class
