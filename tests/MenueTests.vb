''' <summary>
''' Drives the main form through its menus after Verfahren has written a procedure file and entered
''' it as recent entry 1 in the ini. Clicking mVerfahren1 loads that file: the DAT and LIN paths
''' fill the text boxes, FG picks the authority entry by position and the report entries are
''' enabled. Reports started from the menu are written beside the files they read, named after them
''' with a kind such as .hae.txt, .tst.txt or .err.txt. The last test shows that the line-course
''' test after a Datenzusammenstellung writes its findings under the line-course file's name,
''' without the raw-data list.
''' </summary>
Public Class MenueTests

    <Fact>
    Public Sub VerfahrenAusDerListeFuelltFensterUndStelle()
        Dim ordner = NeuerOrdner()
        Dim datei = Verfahren(ordner, "nivnetz_2024.dat", "nivnetz_2024.lin", 1)
        Using f = Hauptfenster()
            f.mVerfahren1.PerformClick()

            Assert.Equal(Path.Combine(ordner, "nivnetz_2024.dat"), f.txtMessdatendatei.Text)
            Assert.Equal(Path.Combine(ordner, "nivnetz_2024.lin"), f.txtLinienverlaufsdatei.Text)
            ' FG=1 selects the second entry, so positions count from 0. This authority offers loop
            ' limits of orders 1 and 2 only.
            Assert.Equal("2,BS,Beispielstadt", f.cmbLand.Text.Trim)
            Assert.Equal({1, 2}, f.cmbFehlergrenzeSchleife.Items.Cast(Of Integer))
            Assert.True(f.mBearbeitenLvz.Enabled And f.mDateiPunktliste.Enabled And f.ToolStripButton14.Enabled)
            Assert.Contains("1=" & datei, File.ReadAllLines(Inidatei(ordner)))
        End Using
    End Sub

    <Fact>
    Public Sub BerichtUeberDasMenueLiegtNebenDerMessdatendatei()
        Dim ordner = NeuerOrdner()
        Verfahren(ordner, "nachmessung_2024.dat", "nivnetz_2024.lin", 0)
        Using f = Hauptfenster()
            f.mVerfahren1.PerformClick()
            f.mBearbeitenHae.PerformClick()
        End Using
        Assert.Contains("Arbeitsnummer(n):              20240031", File.ReadAllLines(Path.Combine(ordner, "nachmessung_2024.hae.txt")))
    End Sub

    ''' <summary>
    ''' Messdatentest writes the file that Datei - Messdatentest Datei anzeigen opens.
    ''' </summary>
    <Fact>
    Public Sub MessdatentestSchreibtDieTestdatei()
        Dim ordner = NeuerOrdner()
        Verfahren(ordner, "fehler_header.dat", "nivnetz_2024.lin", 0)
        Using f = Hauptfenster()
            f.mVerfahren1.PerformClick()
            f.mBearbeitenTest.PerformClick()
        End Using
        Assert.Contains("Zalvetix (1.0) - Datentest", File.ReadAllLines(Path.Combine(ordner, "fehler_header.tst.txt")))
    End Sub

    ''' <summary>
    ''' Linienverlaufsdatentest after a Datenzusammenstellung reports only the line course.
    ''' </summary>
    <Fact>
    Public Sub LinienverlaufsdatentestNachDatenzusammenstellung()
        Dim ordner = NeuerOrdner()
        Verfahren(ordner, "nivnetz_2024.dat", "fehler_verlauf.lin", 0)
        Using f = Hauptfenster()
            f.mVerfahren1.PerformClick()
            f.mBearbeitenRoh.PerformClick()
            Assert.True(File.Exists(Path.Combine(ordner, "nivnetz_2024.roh.txt")))
            f.mBearbeitenTestLin.PerformClick()
        End Using
        Dim fehler = File.ReadAllText(Path.Combine(ordner, "fehler_verlauf.err.txt"))
        Assert.Contains("3512-0-0102-0: Das Punktkennzeichen ungültig.", fehler)
        Assert.DoesNotContain("Rohdatenzusammenstellung", fehler)
    End Sub

End Class
