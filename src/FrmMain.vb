' Main form that loads reference data and lets the user pick inputs for processing. On Load it
' adds version info to the title, may start an update check, and lays out the controls. On Shown,
' once the form is visible, it reads the recent-project list, fills cmbLand with one entry per
' country code from GetAnzahlLaender, GetLaenderkennungen and GetInfoLand, reads the options, and
' loads the key table into sliste when the key file exists. Commatext splits one text line into
' fields on a separator while ignoring separators inside double quotes.
Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A tab followed by a space, so two characters long; Commatext compares one character at a
    ''' time with its trenner, so a two-character separator there would never match.
    ''' </summary>
    Const TRENNER09 = Chr(9) + " "

    'Variablen im weiteren Klassenumfang deklarieren
    ''' <summary>
    ''' Recent project files, kept at nine entries: index 0 maps to mVerfahren1 and index 8 to
    ''' mVerfahren9.
    ''' </summary>
    Dim verfahren As New List(Of String)
    Dim VerfahrenInidatei As String = ""

    Dim dliste As New List(Of TStrecke)
    ''' <summary>
    ''' Passed with fliste and the key file path to Schltab_Load at the end of FrmMain_Shown, which
    ''' runs only when that file exists.
    ''' </summary>
    Dim sliste As New List(Of TSchltab)
    Dim fliste As New List(Of String)
    ''' <summary>
    ''' "64" when the process runs as 64-bit, otherwise "32"; set once when the form is constructed,
    ''' since the bitness of a running process cannot change.
    ''' </summary>
    Private _BitProgramm As String = If(System.Environment.Is64BitProcess, "64", "32")

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tool As System.Windows.Forms.ToolStrip
    Friend WithEvents sta As System.Windows.Forms.StatusStrip
    Friend WithEvents m As System.Windows.Forms.MenuStrip
    Friend WithEvents mVerfahren As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BearbeitenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnsichtToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExtrasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mHilfe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton7 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton9 As System.Windows.Forms.ToolStripButton
    Friend WithEvents mBearbeitenUmsetzen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mBearbeitenTestTag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mBearbeitenZuordnung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mBearbeitenTest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mBearbeitenHae As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mBearbeitenRoh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mBearbeitenLvz As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mBearbeitenWob As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mExtrasOptionen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton10 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mVerfahrenOeffnen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mVerfahrenNeu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mVerfahrenSpeichern As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mVerfahren0 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mVerfahren1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mVerfahren2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mVerfahren3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mVerfahren4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mVerfahren5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mVerfahren6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mVerfahren7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mVerfahren8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mVerfahren9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mVerfahrenBeenden As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DateiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents diaOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents diaSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Label1 As Label
    Friend WithEvents txtMessdatendatei As TextBox
    Friend WithEvents cmdBrowseMessdatendatei As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents txtLinienverlaufsdatei As TextBox
    Friend WithEvents cmdBrowseLinienverlaufsdatei As Button
    Friend WithEvents mDateiDat As ToolStripMenuItem
    Friend WithEvents mDateiLin As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As ToolStripSeparator
    Friend WithEvents mDateiTest As ToolStripMenuItem
    Friend WithEvents mDateiHae As ToolStripMenuItem
    Friend WithEvents mDateiRoh As ToolStripMenuItem
    Friend WithEvents mDateiLvz As ToolStripMenuItem
    Friend WithEvents mDateiWoc As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As ToolStripSeparator
    Friend WithEvents mBearbeitenPunktliste As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As ToolStripSeparator
    Friend WithEvents mDateiPunktliste As ToolStripMenuItem
    Friend WithEvents mDateiErr As ToolStripMenuItem
    Friend WithEvents mHilfeInfo As ToolStripMenuItem
    Friend WithEvents Label3 As Label
    Friend WithEvents cmbLand As ComboBox
    Friend WithEvents ToolStripButton4 As ToolStripButton
    Friend WithEvents mBearbeitenTestLin As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents ToolStripButton11 As ToolStripButton
    Friend WithEvents ToolStripButton12 As ToolStripButton
    Friend WithEvents mBearbeitenTagesdatenAuswerten As ToolStripMenuItem
    Friend WithEvents ToolStripButton13 As ToolStripButton
    Friend WithEvents ToolStripButton14 As ToolStripButton
    Friend WithEvents ToolStripButton15 As ToolStripButton
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents lblVerzeichnis As Label
    Friend WithEvents txtVerzeichnis As TextBox
    Friend WithEvents cmdBrowseVerzeichnis As Button
    Friend WithEvents diaDire As FolderBrowserDialog
    Friend WithEvents cmbFehlergrenzeSchleife As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents mHilfeAnleitung As ToolStripMenuItem
    Friend WithEvents mHilfeWebseite As ToolStripMenuItem
    Friend WithEvents AufNeueVersionPrüfenToolStripMenuItem As ToolStripMenuItem

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub FrmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Versionsinfo anzeigen 
        Me.Text = Me.Text & "  " & Versionen.Versionsinfo

        ' Reads the check box state of the default FrmOptionen instance, so the update check
        ' follows whatever that form currently holds.
        If FrmOptionen.ChkUpdateprüfung.Checked Then Versionen.UpdateCheck()

        ' Runs the layout once directly, so the text boxes and buttons fit the starting client
        ' width without waiting for a Resize event.
        FrmMain_Resize(Me, EventArgs.Empty)

    End Sub

    ''' <summary>
    ''' Shown fires after the form is first displayed, so the status text set here is visible while
    ''' the data is read on the UI thread.
    ''' </summary>
    Private Sub FrmMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Dim i, no, zeichen As Integer
        Dim lno() As Integer
        Dim pname As String

        'Fehlergrenzen einlesen und Schlüsseldaten einlesen
        sta.Items(0).Text = "Fehlergrenzen und Schlüsseldaten werden gelesen..."
        ' Forces a repaint so the status message appears before the blocking reads below.
        Me.Refresh()

        'Verfahren einlesen
        Verfahren_Read()

        i = 0 : no = 0 : zeichen = 0
        pname = ""

        'lno(0)=Laendercode
        GetAnzahlLaender(no)

        ' ReDim takes an upper bound, so lno gets no + 1 elements; with no = 3 it holds indices 0
        ' to 3, and the loop reads only 0 to 2.
        ReDim lno(no)

        ' Only the first element is passed; the loop below then reads lno(0) through lno(no - 1).
        GetLaenderkennungen(lno(0))

        cmbLand.Items.Clear()

        For i = 0 To no - 1
            ' Resets pname to 250 spaces before each call, so each country starts from a fresh
            ' buffer of that length.
            pname = Space(250)
            GetInfoLand(lno(i), pname, zeichen)
            cmbLand.Items.Add(pname)
        Next


        'Schlüsselatei einlesen
        gOptionen.Read()

        ' When the key file is missing, the method returns here: sliste is not loaded and the
        ' status bar keeps the reading message instead of "Bereit".
        If Not File.Exists(gOptionen.Schlüsseldatei) Then
            MessageBox.Show("Die Schlüsseldatei """ & gOptionen.Schlüsseldatei & """ existiert nicht." & vbNewLine &
                            "Bitte Extras - Optionen öffnen und eine" &
                            " Schlüsseldatei oder -datenbank angeben!",
                            "Die Schlüsseltabelle lesen", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor

        Schltab_Load(fliste, gOptionen.Schlüsseldatei, sliste)

        Me.Cursor = Cursors.Default

        sta.Items(0).Text = "Bereit"
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Keeps a 16-pixel margin and puts each browse button directly right of its text box. With a
    ''' client width of 600 and a button width of 80, txtVerzeichnis becomes 504 wide, the button's
    ''' left edge is txtVerzeichnis.Left + 504, and both combo boxes become 584 wide.
    ''' </summary>
    Private Sub FrmMain_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        'Grösse der Menübereichskomponenten ändern
        txtVerzeichnis.Width = ClientSize.Width - cmdBrowseVerzeichnis.Width - 16
        cmdBrowseVerzeichnis.Left = txtVerzeichnis.Left + txtVerzeichnis.Width

        ' The other two path boxes and their buttons copy the directory row, so all three rows
        ' line up.
        txtMessdatendatei.Width = txtVerzeichnis.Width
        cmdBrowseMessdatendatei.Left = cmdBrowseVerzeichnis.Left
        txtLinienverlaufsdatei.Width = txtVerzeichnis.Width
        cmdBrowseLinienverlaufsdatei.Left = cmdBrowseVerzeichnis.Left
        cmbLand.Width = ClientSize.Width - 16
        cmbFehlergrenzeSchleife.Width = ClientSize.Width - 16

    End Sub
    ''' <summary>
    ''' Fixed at compile time by the DEBUG constant, not at run time.
    ''' </summary>
    Public ReadOnly Property IsDebug() As Boolean
        Get
#If DEBUG Then
            Return True
#Else
            Return False
#End If
        End Get
    End Property

    Public ReadOnly Property BitProgramm() As String
        Get
            Return _BitProgramm
        End Get
    End Property

    ''' <summary>
    ''' Walks the line one character at a time, flipping anf at every double quote, and cuts a field
    ''' at each separator found while anf is False. Each field is trimmed, its quotes become spaces,
    ''' and it is trimmed again. liste is cleared first and filled in place. For the line a;"b;c";d
    ''' with trenner ";" this gives a, b;c and d and returns 3.
    ''' </summary>
    Function Commatext(ByVal zeile As String, ByVal trenner As String, ByRef liste As List(Of String)) As Integer
        liste.Clear()

        Dim i, s As Integer
        Dim hilf As String = ""
        Dim anf As Boolean = False
        For i = 0 To zeile.Length - 1
            ' Quotes only switch the mode; they stay in the text until the field is cut, and an
            ' unmatched quote makes every later separator count as quoted.
            If zeile.Substring(i, 1) = """" Then anf = Not anf
            If zeile.Substring(i, 1) = trenner And Not anf Then
                hilf = zeile.Substring(s, i - s).Trim
                ' Anführungsstriche am Anfang löschen
                hilf = hilf.Replace(Chr(34), " "c).Trim
                liste.Add(hilf)
                s = i + 1
            End If
        Next
        ' After the loop i equals zeile.Length, so this takes the text after the last separator,
        ' with its quotes removed like the others.
        liste.Add(zeile.Substring(s, i - s).Trim.Replace(Chr(34), " "c).Trim)

        ' A line with n separators outside quotes yields n + 1 fields; an empty line yields one
        ' empty field, so the result is never below 1.
        Return liste.Count
    End Function

End Class
