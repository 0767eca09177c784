Imports System.IO

''' <summary>
''' Types, options and helpers that the forms share.
''' </summary>
Public Module modGlobal

    ''' <summary>
    ''' One set-up (StPkt) of a run; nr counts from 0 within the run.
    ''' </summary>
    Structure TStand
        Public nr As Integer            'Standpunktnummer
        Public zielweite As Integer     'Zielweite
        Public r1 As Long               'Lattenablesung
        Public v1 As Long               'Visurablesung
        Public r2 As Long
        Public v2 As Long
    End Structure

    ''' <summary>
    ''' One run of a measurement file with its header and set-ups. dh is in millimetres, weg in
    ''' metres. A value type: changed copies are written back into the lists.
    ''' </summary>
    Structure TStrecke
        Public version, strecke, staende As Integer         'Versionsnummer, Strecke, Anzahl Stände
        Public umsetzung As String                          'Version der Umsetzung
        Public apkz As String                               'Anfangspunktkennzeichen
        Public epkz As String                               'Endpunktkennzeichen
        Public arbeit As String                             'Arbeitnummer
        Public datumstr As String                           'Datum wie gelesen (TTMMJJJJ)
        Public datum As Date                                'Datum
        Public woche As Integer                             'Kalenderwoche
        Public tag As String                                'Wochentag (MO..SO)
        Public zeit, linie As String                        'Zeit, Linie
        Public instrument As Integer                        'Gerätenummer
        Public la_stand As Integer                          'Lattenstand
        Public la_teilung As Integer                        'Lattenteilung
        Public la_unter As Integer                          'Lattenuntersatz
        Public la_paar As Integer                           'Lattenpaar
        Public beobachter As Integer                        'Beobachterkennzahl
        Public genauigkeit As Integer                       'Genauigkeitsklasse
        Public ablesefolge As Integer                       'Ablesefolge
        Public richtung As Integer                          'Messungsrichtung H / R / Abbruch
        Public messart As Integer                           'Messungsart
        Public lu_temperatur As Integer                     'Lufttemperatur
        Public lu_feuchte As Integer                        'Luftfeuchtigkeit
        Public bedeckung As Integer                         'Bedeckungsgrad
        Public wind As Integer                              'Windstärke
        Public boden As Integer                             'Zustand des Bodens
        Public verkehr As Integer                           'Verkehrsbelastung
        Public sonder As Integer                            'Besonderheiten
        Public stand As List(Of TStand)                     'Standliste
        Public dh As Double                                 'Höhenunterschied
        Public weg As Double                                'Messweg
        Public benutzt As Boolean                           'in einer Liste verwendet
    End Structure

    ''' <summary>
    ''' One record of the key table: section, index and the whole line.
    ''' </summary>
    Structure TSchltab
        Public abschnitt As Integer
        Public index As Integer
        Public text As String
    End Structure

    ''' <summary>
    ''' One line of the line-course file; art is "*", " ", "#+", "#-" or "P" for a point line.
    ''' </summary>
    Structure TVerlauf
        Public art, text As String
        Public pkz, kennung, hoehe, jahr, hst, linie As String
        Public x, y, lst, name, datum1, datum2 As String
    End Structure

    ''' <summary>
    ''' Program options, kept in section [Optionen] of Zalvetix.ini.
    ''' </summary>
    Public Class TOptionen
        Public Editor As String = ""
        Public Schlüsseldatei As String = ""
        Public Versionsprüfung As Boolean = True

        Public Sub Read()
            Editor = Ini.Read("Optionen", "Editor", "", "")
            Schlüsseldatei = Ini.Read("Optionen", "Schluesseldatei", "", "")
            Versionsprüfung = Ini.Read("Optionen", "Versionspruefung", "1", "") = "1"
        End Sub

        Public Sub Save()
            Ini.Write("Optionen", "Editor", Editor, "")
            Ini.Write("Optionen", "Schluesseldatei", Schlüsseldatei, "")
            Ini.Write("Optionen", "Versionspruefung", If(Versionsprüfung, "1", "0"), "")
        End Sub
    End Class

    Public gOptionen As New TOptionen

    ''' <summary>
    ''' Starts the editor set in the options with the full path of datei.
    ''' </summary>
    Public Sub DateiImEditorÖffnen(datei As String)
        Try
            Process.Start(gOptionen.Editor, """" & Path.GetFullPath(datei) & """")
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & "Bitte Extras - Optionen öffnen und einen Editor angeben!",
                            "Datei im Editor öffnen", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Hands a file or a web address to the desktop: on Unix through xdg-open, elsewhere through
    ''' Process.Start.
    ''' </summary>
    Public Sub MitStandardprogrammÖffnen(pfad As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Process.Start("xdg-open", """" & pfad & """")
        Else
            Process.Start(pfad)
        End If
    End Sub

End Module
