Imports System.Net

''' <summary>
''' The program's version and web address, and the check for a newer version.
''' </summary>
Module Versionen

    Public Const Versionsnummer As String = "1.0"

    ''' <summary>
    ''' The version number with the bitness of the process and, in a debug build, "Debug".
    ''' </summary>
    Public ReadOnly Property Versionsinfo As String
        Get
            Return Versionsnummer & " (" & FrmMain.BitProgramm & " Bit" & If(FrmMain.IsDebug, ", Debug", "") & ")"
        End Get
    End Property

    ''' <summary>
    ''' The program's web address from Zalvetix.ini; its file version.txt holds the newest version
    ''' number.
    ''' </summary>
    Public ReadOnly Property Webseite As String
        Get
            Return Ini.Read("Optionen", "Webseite", "http://localhost:8000/", "")
        End Get
    End Property

    ''' <summary>
    ''' Reads the newest version number from version.txt at adresse into neueste. Returns 1 when it
    ''' is newer than Versionsnummer, 0 when it is not, and -1 when the check failed.
    ''' </summary>
    Public Function VersionVergleichen(adresse As String, ByRef neueste As String) As Integer
        Try
            Using client As New WebClient()
                neueste = client.DownloadString(New Uri(New Uri(adresse), "version.txt")).Trim
            End Using
            Return If(New Version(neueste) > New Version(Versionsnummer), 1, 0)
        Catch ex As Exception
            Return -1
        End Try
    End Function

    Private Sub NeueVersionMelden(neueste As String)
        MessageBox.Show("Die neue Version " & neueste & " von Zalvetix ist verfügbar unter" & vbNewLine & Webseite,
                        "Zalvetix - Versionsprüfung", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' The check at start: it speaks only of a newer version, and only when the option is set.
    ''' </summary>
    Public Sub UpdateCheck()
        Dim neueste As String = ""
        gOptionen.Read()
        If gOptionen.Versionsprüfung AndAlso VersionVergleichen(Webseite, neueste) = 1 Then NeueVersionMelden(neueste)
    End Sub

    Public Sub AufNeueVersionPrüfenMenu()
        Dim neueste As String = ""
        Select Case VersionVergleichen(Webseite, neueste)
            Case 1
                NeueVersionMelden(neueste)
            Case 0
                MessageBox.Show("Zalvetix " & Versionsnummer & " ist aktuell.", "Zalvetix - Versionsprüfung")
            Case Else
                MessageBox.Show("Die Versionsprüfung ist fehlgeschlagen:" & vbNewLine & Webseite & " ist nicht erreichbar.",
                                "Zalvetix - Versionsprüfung", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Select
    End Sub

End Module
