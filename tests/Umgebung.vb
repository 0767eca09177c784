Imports System.Reflection

''' <summary>
''' Surroundings of a test: a fresh folder with the sample data and the program's own
''' Zalvetix.ini in it, with the sample key file, an editor that does nothing and a web address
''' that nothing answers, and first in PATH an xdg-open that writes its argument to xdg-open.txt.
''' </summary>
Module Umgebung

    Public Function NeuerOrdner() As String
        Dim ordner As String = Path.Combine(Path.GetTempPath(), "zalvetix-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.Combine(ordner, "Zalvetix"))
        For Each datei In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "daten"))
            File.Copy(datei, Path.Combine(ordner, Path.GetFileName(datei)))
        Next
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", ordner)
        Dim xdgOpen As String = Path.Combine(ordner, "xdg-open")
        File.WriteAllText(xdgOpen, "#!/bin/sh" & vbLf & "printf '%s' ""$1"" > ""$0.tmp"" && mv ""$0.tmp"" ""$0.txt""" & vbLf)
        Process.Start("chmod", "+x """ & xdgOpen & """").WaitForExit()
        Environment.SetEnvironmentVariable("PATH", ordner & ":" & Environment.GetEnvironmentVariable("PATH"))
        File.WriteAllLines(Inidatei(ordner), {"[Optionen]", "Schluesseldatei=" & Path.Combine(ordner, "schluessel.txt"),
                                              "Editor=/bin/true", "Webseite=http://127.0.0.1:1/"})
        Return ordner
    End Function

    ''' <summary>
    ''' What the program handed to xdg-open, waiting up to five seconds for it.
    ''' </summary>
    Public Function XdgOpenArgument(ordner As String) As String
        Dim datei As String = Path.Combine(ordner, "xdg-open.txt")
        For i = 1 To 50
            If File.Exists(datei) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return File.ReadAllText(datei)
    End Function

    Public Function Inidatei(ordner As String) As String
        Return Path.Combine(ordner, "Zalvetix", "Zalvetix.ini")
    End Function

    ''' <summary>
    ''' Lets the form handle what is waiting, its Shown event among it.
    ''' </summary>
    Public Sub Abarbeiten()
        For i = 1 To 20
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
    End Sub

    ''' <summary>
    ''' FrmMain as the program shows it, with the key table read.
    ''' </summary>
    Public Function Hauptfenster() As FrmMain
        Dim f As New FrmMain()
        f.Show()
        Abarbeiten()
        Return f
    End Function

    ''' <summary>
    ''' A procedure file with DAT, LIN and FG, named as recent entry 1 in Zalvetix.ini.
    ''' </summary>
    Public Function Verfahren(ordner As String, dat As String, lin As String, fg As Integer) As String
        Dim datei As String = Path.Combine(ordner, "verfahren.ini")
        File.WriteAllLines(datei, {"[Zalvetix]", "DAT=" & Path.Combine(ordner, dat), "LIN=" & Path.Combine(ordner, lin), "FG=" & fg})
        File.AppendAllLines(Inidatei(ordner), {"[Recent Files]", "1=" & datei})
        Return datei
    End Function

    Public Function Feld(Of T)(objekt As Object, name As String) As T
        Return CType(objekt.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(objekt), T)
    End Function

End Module
