Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMain))
        Me.tool = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton10 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton8 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton12 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton13 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton14 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton15 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton7 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton9 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton11 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.sta = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.m = New System.Windows.Forms.MenuStrip()
        Me.mVerfahren = New System.Windows.Forms.ToolStripMenuItem()
        Me.mVerfahrenOeffnen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mVerfahrenNeu = New System.Windows.Forms.ToolStripMenuItem()
        Me.mVerfahrenSpeichern = New System.Windows.Forms.ToolStripMenuItem()
        Me.mVerfahren0 = New System.Windows.Forms.ToolStripSeparator()
        Me.mVerfahren1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mVerfahren2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mVerfahren3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mVerfahren4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mVerfahren5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mVerfahren6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mVerfahren7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mVerfahren8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mVerfahren9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mVerfahrenBeenden = New System.Windows.Forms.ToolStripMenuItem()
        Me.BearbeitenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mBearbeitenUmsetzen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mBearbeitenTestTag = New System.Windows.Forms.ToolStripMenuItem()
        Me.mBearbeitenTagesdatenAuswerten = New System.Windows.Forms.ToolStripMenuItem()
        Me.mBearbeitenZuordnung = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mBearbeitenTest = New System.Windows.Forms.ToolStripMenuItem()
        Me.mBearbeitenTestLin = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mBearbeitenHae = New System.Windows.Forms.ToolStripMenuItem()
        Me.mBearbeitenRoh = New System.Windows.Forms.ToolStripMenuItem()
        Me.mBearbeitenLvz = New System.Windows.Forms.ToolStripMenuItem()
        Me.mBearbeitenWob = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mBearbeitenPunktliste = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnsichtToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DateiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mDateiDat = New System.Windows.Forms.ToolStripMenuItem()
        Me.mDateiLin = New System.Windows.Forms.ToolStripMenuItem()
        Me.mDateiErr = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mDateiTest = New System.Windows.Forms.ToolStripMenuItem()
        Me.mDateiHae = New System.Windows.Forms.ToolStripMenuItem()
        Me.mDateiRoh = New System.Windows.Forms.ToolStripMenuItem()
        Me.mDateiLvz = New System.Windows.Forms.ToolStripMenuItem()
        Me.mDateiWoc = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mDateiPunktliste = New System.Windows.Forms.ToolStripMenuItem()
        Me.mHilfe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mHilfeAnleitung = New System.Windows.Forms.ToolStripMenuItem()
        Me.mHilfeInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mHilfeWebseite = New System.Windows.Forms.ToolStripMenuItem()
        Me.AufNeueVersionPrüfenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExtrasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mExtrasOptionen = New System.Windows.Forms.ToolStripMenuItem()
        Me.diaOpen = New System.Windows.Forms.OpenFileDialog()
        Me.diaSave = New System.Windows.Forms.SaveFileDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtMessdatendatei = New System.Windows.Forms.TextBox()
        Me.cmdBrowseMessdatendatei = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtLinienverlaufsdatei = New System.Windows.Forms.TextBox()
        Me.cmdBrowseLinienverlaufsdatei = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbLand = New System.Windows.Forms.ComboBox()
        Me.lblVerzeichnis = New System.Windows.Forms.Label()
        Me.txtVerzeichnis = New System.Windows.Forms.TextBox()
        Me.cmdBrowseVerzeichnis = New System.Windows.Forms.Button()
        Me.diaDire = New System.Windows.Forms.FolderBrowserDialog()
        Me.cmbFehlergrenzeSchleife = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tool.SuspendLayout()
        Me.sta.SuspendLayout()
        Me.m.SuspendLayout()
        Me.SuspendLayout()
        '
        'tool
        '
        Me.tool.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.tool.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton10, Me.ToolStripButton4, Me.ToolStripSeparator1, Me.ToolStripButton2, Me.ToolStripButton8, Me.ToolStripButton12, Me.ToolStripButton3, Me.ToolStripSeparator2, Me.ToolStripButton13, Me.ToolStripButton14, Me.ToolStripButton15, Me.ToolStripSeparator5, Me.ToolStripButton5, Me.ToolStripButton7, Me.ToolStripButton9, Me.ToolStripButton6, Me.ToolStripButton11, Me.ToolStripSeparator3})
        Me.tool.Location = New System.Drawing.Point(0, 24)
        Me.tool.Name = "tool"
        Me.tool.Size = New System.Drawing.Size(676, 31)
        Me.tool.TabIndex = 0
        Me.tool.Text = "ToolStrip1"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButton1.Text = "Verfahren öffnen"
        '
        'ToolStripButton10
        '
        Me.ToolStripButton10.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton10.Image = CType(resources.GetObject("ToolStripButton10.Image"), System.Drawing.Image)
        Me.ToolStripButton10.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton10.Name = "ToolStripButton10"
        Me.ToolStripButton10.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButton10.Text = "Neues Verfahren"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = CType(resources.GetObject("ToolStripButton4.Image"), System.Drawing.Image)
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButton4.Text = "ToolStripButton4"
        Me.ToolStripButton4.ToolTipText = "Aktuelles Verfahren speichern"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 31)
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButton2.Text = "Gerätedatei umsetzen"
        '
        'ToolStripButton8
        '
        Me.ToolStripButton8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton8.Image = CType(resources.GetObject("ToolStripButton8.Image"), System.Drawing.Image)
        Me.ToolStripButton8.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton8.Name = "ToolStripButton8"
        Me.ToolStripButton8.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButton8.Text = "Datentest"
        '
        'ToolStripButton12
        '
        Me.ToolStripButton12.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton12.Image = CType(resources.GetObject("ToolStripButton12.Image"), System.Drawing.Image)
        Me.ToolStripButton12.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton12.Name = "ToolStripButton12"
        Me.ToolStripButton12.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButton12.Text = "Tagesdaten auswerten"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = CType(resources.GetObject("ToolStripButton3.Image"), System.Drawing.Image)
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButton3.Text = "Tagesdaten den Arbeitdaten zuordnen"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 31)
        '
        'ToolStripButton13
        '
        Me.ToolStripButton13.Enabled = False
        Me.ToolStripButton13.Image = CType(resources.GetObject("ToolStripButton13.Image"), System.Drawing.Image)
        Me.ToolStripButton13.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolStripButton13.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton13.Name = "ToolStripButton13"
        Me.ToolStripButton13.Size = New System.Drawing.Size(43, 28)
        Me.ToolStripButton13.Text = "D"
        Me.ToolStripButton13.ToolTipText = "Datenzusammenstellung erstellen"
        '
        'ToolStripButton14
        '
        Me.ToolStripButton14.Enabled = False
        Me.ToolStripButton14.Image = CType(resources.GetObject("ToolStripButton14.Image"), System.Drawing.Image)
        Me.ToolStripButton14.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton14.Name = "ToolStripButton14"
        Me.ToolStripButton14.Size = New System.Drawing.Size(41, 28)
        Me.ToolStripButton14.Text = "L"
        Me.ToolStripButton14.ToolTipText = "Linienverzeichnis erstellen"
        '
        'ToolStripButton15
        '
        Me.ToolStripButton15.Enabled = False
        Me.ToolStripButton15.Image = CType(resources.GetObject("ToolStripButton15.Image"), System.Drawing.Image)
        Me.ToolStripButton15.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton15.Name = "ToolStripButton15"
        Me.ToolStripButton15.Size = New System.Drawing.Size(46, 28)
        Me.ToolStripButton15.Text = "W"
        Me.ToolStripButton15.ToolTipText = "Wochenbericht erstellen"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 31)
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton5.Enabled = False
        Me.ToolStripButton5.Image = CType(resources.GetObject("ToolStripButton5.Image"), System.Drawing.Image)
        Me.ToolStripButton5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButton5.Text = "Messdatendatei"
        '
        'ToolStripButton7
        '
        Me.ToolStripButton7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton7.Enabled = False
        Me.ToolStripButton7.Image = CType(resources.GetObject("ToolStripButton7.Image"), System.Drawing.Image)
        Me.ToolStripButton7.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton7.Name = "ToolStripButton7"
        Me.ToolStripButton7.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButton7.Text = "Linienverlaufsdatei"
        '
        'ToolStripButton9
        '
        Me.ToolStripButton9.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton9.Enabled = False
        Me.ToolStripButton9.Image = CType(resources.GetObject("ToolStripButton9.Image"), System.Drawing.Image)
        Me.ToolStripButton9.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton9.Name = "ToolStripButton9"
        Me.ToolStripButton9.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButton9.Text = "Fehlerdatei"
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton6.Enabled = False
        Me.ToolStripButton6.Image = CType(resources.GetObject("ToolStripButton6.Image"), System.Drawing.Image)
        Me.ToolStripButton6.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButton6.Text = "Ergebnisdatei"
        Me.ToolStripButton6.Visible = False
        '
        'ToolStripButton11
        '
        Me.ToolStripButton11.AutoToolTip = False
        Me.ToolStripButton11.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton11.Enabled = False
        Me.ToolStripButton11.Image = CType(resources.GetObject("ToolStripButton11.Image"), System.Drawing.Image)
        Me.ToolStripButton11.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton11.Name = "ToolStripButton11"
        Me.ToolStripButton11.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButton11.Text = "ToolStripButton11"
        Me.ToolStripButton11.ToolTipText = "Netzgrafik"
        Me.ToolStripButton11.Visible = False
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 31)
        '
        'sta
        '
        Me.sta.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.sta.Location = New System.Drawing.Point(0, 308)
        Me.sta.Name = "sta"
        Me.sta.Size = New System.Drawing.Size(676, 22)
        Me.sta.TabIndex = 1
        Me.sta.Text = "Fehlergrenzen und Schlüsseldaten werden gelesen..."
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 17)
        '
        'm
        '
        Me.m.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mVerfahren, Me.BearbeitenToolStripMenuItem, Me.AnsichtToolStripMenuItem, Me.DateiToolStripMenuItem, Me.mHilfe, Me.ExtrasToolStripMenuItem})
        Me.m.Location = New System.Drawing.Point(0, 0)
        Me.m.Name = "m"
        Me.m.Size = New System.Drawing.Size(676, 24)
        Me.m.TabIndex = 2
        Me.m.Text = "m"
        '
        'mVerfahren
        '
        Me.mVerfahren.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mVerfahrenOeffnen, Me.mVerfahrenNeu, Me.mVerfahrenSpeichern, Me.mVerfahren0, Me.mVerfahren1, Me.mVerfahren2, Me.mVerfahren3, Me.mVerfahren4, Me.mVerfahren5, Me.mVerfahren6, Me.mVerfahren7, Me.mVerfahren8, Me.mVerfahren9, Me.ToolStripMenuItem2, Me.mVerfahrenBeenden})
        Me.mVerfahren.Name = "mVerfahren"
        Me.mVerfahren.Size = New System.Drawing.Size(70, 20)
        Me.mVerfahren.Text = "Verfahren"
        '
        'mVerfahrenOeffnen
        '
        Me.mVerfahrenOeffnen.Image = CType(resources.GetObject("mVerfahrenOeffnen.Image"), System.Drawing.Image)
        Me.mVerfahrenOeffnen.Name = "mVerfahrenOeffnen"
        Me.mVerfahrenOeffnen.Size = New System.Drawing.Size(180, 22)
        Me.mVerfahrenOeffnen.Text = "Öffnen"
        '
        'mVerfahrenNeu
        '
        Me.mVerfahrenNeu.Image = CType(resources.GetObject("mVerfahrenNeu.Image"), System.Drawing.Image)
        Me.mVerfahrenNeu.Name = "mVerfahrenNeu"
        Me.mVerfahrenNeu.Size = New System.Drawing.Size(180, 22)
        Me.mVerfahrenNeu.Text = "Neu"
        '
        'mVerfahrenSpeichern
        '
        Me.mVerfahrenSpeichern.Image = CType(resources.GetObject("mVerfahrenSpeichern.Image"), System.Drawing.Image)
        Me.mVerfahrenSpeichern.Name = "mVerfahrenSpeichern"
        Me.mVerfahrenSpeichern.Size = New System.Drawing.Size(180, 22)
        Me.mVerfahrenSpeichern.Text = "Speichern"
        '
        'mVerfahren0
        '
        Me.mVerfahren0.Name = "mVerfahren0"
        Me.mVerfahren0.Size = New System.Drawing.Size(177, 6)
        Me.mVerfahren0.Visible = False
        '
        'mVerfahren1
        '
        Me.mVerfahren1.Image = CType(resources.GetObject("mVerfahren1.Image"), System.Drawing.Image)
        Me.mVerfahren1.Name = "mVerfahren1"
        Me.mVerfahren1.Size = New System.Drawing.Size(180, 22)
        Me.mVerfahren1.Text = "1"
        Me.mVerfahren1.Visible = False
        '
        'mVerfahren2
        '
        Me.mVerfahren2.Image = CType(resources.GetObject("mVerfahren2.Image"), System.Drawing.Image)
        Me.mVerfahren2.Name = "mVerfahren2"
        Me.mVerfahren2.Size = New System.Drawing.Size(180, 22)
        Me.mVerfahren2.Text = "2"
        Me.mVerfahren2.Visible = False
        '
        'mVerfahren3
        '
        Me.mVerfahren3.Image = CType(resources.GetObject("mVerfahren3.Image"), System.Drawing.Image)
        Me.mVerfahren3.Name = "mVerfahren3"
        Me.mVerfahren3.Size = New System.Drawing.Size(180, 22)
        Me.mVerfahren3.Text = "3"
        Me.mVerfahren3.Visible = False
        '
        'mVerfahren4
        '
        Me.mVerfahren4.Image = CType(resources.GetObject("mVerfahren4.Image"), System.Drawing.Image)
        Me.mVerfahren4.Name = "mVerfahren4"
        Me.mVerfahren4.Size = New System.Drawing.Size(180, 22)
        Me.mVerfahren4.Text = "4"
        Me.mVerfahren4.Visible = False
        '
        'mVerfahren5
        '
        Me.mVerfahren5.Image = CType(resources.GetObject("mVerfahren5.Image"), System.Drawing.Image)
        Me.mVerfahren5.Name = "mVerfahren5"
        Me.mVerfahren5.Size = New System.Drawing.Size(180, 22)
        Me.mVerfahren5.Text = "5"
        Me.mVerfahren5.Visible = False
        '
        'mVerfahren6
        '
        Me.mVerfahren6.Image = CType(resources.GetObject("mVerfahren6.Image"), System.Drawing.Image)
        Me.mVerfahren6.Name = "mVerfahren6"
        Me.mVerfahren6.Size = New System.Drawing.Size(180, 22)
        Me.mVerfahren6.Text = "6"
        Me.mVerfahren6.Visible = False
        '
        'mVerfahren7
        '
        Me.mVerfahren7.Image = CType(resources.GetObject("mVerfahren7.Image"), System.Drawing.Image)
        Me.mVerfahren7.Name = "mVerfahren7"
        Me.mVerfahren7.Size = New System.Drawing.Size(180, 22)
        Me.mVerfahren7.Text = "7"
        Me.mVerfahren7.Visible = False
        '
        'mVerfahren8
        '
        Me.mVerfahren8.Image = CType(resources.GetObject("mVerfahren8.Image"), System.Drawing.Image)
        Me.mVerfahren8.Name = "mVerfahren8"
        Me.mVerfahren8.Size = New System.Drawing.Size(180, 22)
        Me.mVerfahren8.Text = "8"
        Me.mVerfahren8.Visible = False
        '
        'mVerfahren9
        '
        Me.mVerfahren9.Image = CType(resources.GetObject("mVerfahren9.Image"), System.Drawing.Image)
        Me.mVerfahren9.Name = "mVerfahren9"
        Me.mVerfahren9.Size = New System.Drawing.Size(180, 22)
        Me.mVerfahren9.Text = "9"
        Me.mVerfahren9.Visible = False
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(177, 6)
        '
        'mVerfahrenBeenden
        '
        Me.mVerfahrenBeenden.Image = CType(resources.GetObject("mVerfahrenBeenden.Image"), System.Drawing.Image)
        Me.mVerfahrenBeenden.Name = "mVerfahrenBeenden"
        Me.mVerfahrenBeenden.Size = New System.Drawing.Size(180, 22)
        Me.mVerfahrenBeenden.Text = "Programm beenden"
        '
        'BearbeitenToolStripMenuItem
        '
        Me.BearbeitenToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mBearbeitenUmsetzen, Me.mBearbeitenTestTag, Me.mBearbeitenTagesdatenAuswerten, Me.mBearbeitenZuordnung, Me.ToolStripSeparator4, Me.mBearbeitenTest, Me.mBearbeitenTestLin, Me.ToolStripMenuItem1, Me.mBearbeitenHae, Me.mBearbeitenRoh, Me.mBearbeitenLvz, Me.mBearbeitenWob, Me.ToolStripMenuItem4, Me.mBearbeitenPunktliste})
        Me.BearbeitenToolStripMenuItem.Name = "BearbeitenToolStripMenuItem"
        Me.BearbeitenToolStripMenuItem.Size = New System.Drawing.Size(75, 20)
        Me.BearbeitenToolStripMenuItem.Text = "Bearbeiten"
        '
        'mBearbeitenUmsetzen
        '
        Me.mBearbeitenUmsetzen.Image = CType(resources.GetObject("mBearbeitenUmsetzen.Image"), System.Drawing.Image)
        Me.mBearbeitenUmsetzen.Name = "mBearbeitenUmsetzen"
        Me.mBearbeitenUmsetzen.Size = New System.Drawing.Size(252, 22)
        Me.mBearbeitenUmsetzen.Text = "Datenumsetzung"
        '
        'mBearbeitenTestTag
        '
        Me.mBearbeitenTestTag.Image = CType(resources.GetObject("mBearbeitenTestTag.Image"), System.Drawing.Image)
        Me.mBearbeitenTestTag.Name = "mBearbeitenTestTag"
        Me.mBearbeitenTestTag.Size = New System.Drawing.Size(252, 22)
        Me.mBearbeitenTestTag.Text = "Datentest (Tagesdatei)"
        '
        'mBearbeitenTagesdatenAuswerten
        '
        Me.mBearbeitenTagesdatenAuswerten.Image = CType(resources.GetObject("mBearbeitenTagesdatenAuswerten.Image"), System.Drawing.Image)
        Me.mBearbeitenTagesdatenAuswerten.Name = "mBearbeitenTagesdatenAuswerten"
        Me.mBearbeitenTagesdatenAuswerten.Size = New System.Drawing.Size(252, 22)
        Me.mBearbeitenTagesdatenAuswerten.Text = "Tagesdaten auswerten"
        '
        'mBearbeitenZuordnung
        '
        Me.mBearbeitenZuordnung.Image = CType(resources.GetObject("mBearbeitenZuordnung.Image"), System.Drawing.Image)
        Me.mBearbeitenZuordnung.Name = "mBearbeitenZuordnung"
        Me.mBearbeitenZuordnung.Size = New System.Drawing.Size(252, 22)
        Me.mBearbeitenZuordnung.Text = "Datenzuordnung"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(249, 6)
        '
        'mBearbeitenTest
        '
        Me.mBearbeitenTest.Enabled = False
        Me.mBearbeitenTest.Image = CType(resources.GetObject("mBearbeitenTest.Image"), System.Drawing.Image)
        Me.mBearbeitenTest.Name = "mBearbeitenTest"
        Me.mBearbeitenTest.Size = New System.Drawing.Size(252, 22)
        Me.mBearbeitenTest.Text = "Messdatentest (Arbeit)"
        '
        'mBearbeitenTestLin
        '
        Me.mBearbeitenTestLin.Enabled = False
        Me.mBearbeitenTestLin.Image = CType(resources.GetObject("mBearbeitenTestLin.Image"), System.Drawing.Image)
        Me.mBearbeitenTestLin.Name = "mBearbeitenTestLin"
        Me.mBearbeitenTestLin.Size = New System.Drawing.Size(252, 22)
        Me.mBearbeitenTestLin.Text = "Linienverlaufsdatentest (Arbeit)"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(249, 6)
        '
        'mBearbeitenHae
        '
        Me.mBearbeitenHae.Enabled = False
        Me.mBearbeitenHae.Image = CType(resources.GetObject("mBearbeitenHae.Image"), System.Drawing.Image)
        Me.mBearbeitenHae.Name = "mBearbeitenHae"
        Me.mBearbeitenHae.Size = New System.Drawing.Size(252, 22)
        Me.mBearbeitenHae.Text = "Headerdatenliste erstellen"
        '
        'mBearbeitenRoh
        '
        Me.mBearbeitenRoh.Enabled = False
        Me.mBearbeitenRoh.Image = CType(resources.GetObject("mBearbeitenRoh.Image"), System.Drawing.Image)
        Me.mBearbeitenRoh.Name = "mBearbeitenRoh"
        Me.mBearbeitenRoh.Size = New System.Drawing.Size(252, 22)
        Me.mBearbeitenRoh.Text = "Datenzusammenstellung erstellen"
        '
        'mBearbeitenLvz
        '
        Me.mBearbeitenLvz.Enabled = False
        Me.mBearbeitenLvz.Image = CType(resources.GetObject("mBearbeitenLvz.Image"), System.Drawing.Image)
        Me.mBearbeitenLvz.Name = "mBearbeitenLvz"
        Me.mBearbeitenLvz.Size = New System.Drawing.Size(252, 22)
        Me.mBearbeitenLvz.Text = "Linienverzeichnis erstellen"
        '
        'mBearbeitenWob
        '
        Me.mBearbeitenWob.Enabled = False
        Me.mBearbeitenWob.Image = CType(resources.GetObject("mBearbeitenWob.Image"), System.Drawing.Image)
        Me.mBearbeitenWob.Name = "mBearbeitenWob"
        Me.mBearbeitenWob.Size = New System.Drawing.Size(252, 22)
        Me.mBearbeitenWob.Text = "Wochenbericht erstellen"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(249, 6)
        '
        'mBearbeitenPunktliste
        '
        Me.mBearbeitenPunktliste.Image = CType(resources.GetObject("mBearbeitenPunktliste.Image"), System.Drawing.Image)
        Me.mBearbeitenPunktliste.Name = "mBearbeitenPunktliste"
        Me.mBearbeitenPunktliste.Size = New System.Drawing.Size(252, 22)
        Me.mBearbeitenPunktliste.Text = "Punktliste erstellen"
        '
        'AnsichtToolStripMenuItem
        '
        Me.AnsichtToolStripMenuItem.Enabled = False
        Me.AnsichtToolStripMenuItem.Name = "AnsichtToolStripMenuItem"
        Me.AnsichtToolStripMenuItem.Size = New System.Drawing.Size(59, 20)
        Me.AnsichtToolStripMenuItem.Text = "Ansicht"
        Me.AnsichtToolStripMenuItem.Visible = False
        '
        'DateiToolStripMenuItem
        '
        Me.DateiToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mDateiDat, Me.mDateiLin, Me.mDateiErr, Me.ToolStripMenuItem3, Me.mDateiTest, Me.mDateiHae, Me.mDateiRoh, Me.mDateiLvz, Me.mDateiWoc, Me.ToolStripMenuItem5, Me.mDateiPunktliste})
        Me.DateiToolStripMenuItem.Name = "DateiToolStripMenuItem"
        Me.DateiToolStripMenuItem.Size = New System.Drawing.Size(46, 20)
        Me.DateiToolStripMenuItem.Text = "Datei"
        '
        'mDateiDat
        '
        Me.mDateiDat.Enabled = False
        Me.mDateiDat.Image = CType(resources.GetObject("mDateiDat.Image"), System.Drawing.Image)
        Me.mDateiDat.Name = "mDateiDat"
        Me.mDateiDat.Size = New System.Drawing.Size(285, 22)
        Me.mDateiDat.Text = "Messdatendatei anzeigen"
        '
        'mDateiLin
        '
        Me.mDateiLin.Enabled = False
        Me.mDateiLin.Image = CType(resources.GetObject("mDateiLin.Image"), System.Drawing.Image)
        Me.mDateiLin.Name = "mDateiLin"
        Me.mDateiLin.Size = New System.Drawing.Size(285, 22)
        Me.mDateiLin.Text = "Linienverlaufsdatei anzeigen"
        '
        'mDateiErr
        '
        Me.mDateiErr.Enabled = False
        Me.mDateiErr.Image = CType(resources.GetObject("mDateiErr.Image"), System.Drawing.Image)
        Me.mDateiErr.Name = "mDateiErr"
        Me.mDateiErr.Size = New System.Drawing.Size(285, 22)
        Me.mDateiErr.Text = "Fehlerdatei anzeigen"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(282, 6)
        '
        'mDateiTest
        '
        Me.mDateiTest.Enabled = False
        Me.mDateiTest.Image = CType(resources.GetObject("mDateiTest.Image"), System.Drawing.Image)
        Me.mDateiTest.Name = "mDateiTest"
        Me.mDateiTest.Size = New System.Drawing.Size(285, 22)
        Me.mDateiTest.Text = "Messdatentest Datei anzeigen"
        '
        'mDateiHae
        '
        Me.mDateiHae.Enabled = False
        Me.mDateiHae.Image = CType(resources.GetObject("mDateiHae.Image"), System.Drawing.Image)
        Me.mDateiHae.Name = "mDateiHae"
        Me.mDateiHae.Size = New System.Drawing.Size(285, 22)
        Me.mDateiHae.Text = "Headerdaten Datei anzeigen"
        '
        'mDateiRoh
        '
        Me.mDateiRoh.Enabled = False
        Me.mDateiRoh.Image = CType(resources.GetObject("mDateiRoh.Image"), System.Drawing.Image)
        Me.mDateiRoh.Name = "mDateiRoh"
        Me.mDateiRoh.Size = New System.Drawing.Size(285, 22)
        Me.mDateiRoh.Text = "Datenzusammenstellung Datei anzeigen"
        '
        'mDateiLvz
        '
        Me.mDateiLvz.Enabled = False
        Me.mDateiLvz.Image = CType(resources.GetObject("mDateiLvz.Image"), System.Drawing.Image)
        Me.mDateiLvz.Name = "mDateiLvz"
        Me.mDateiLvz.Size = New System.Drawing.Size(285, 22)
        Me.mDateiLvz.Text = "Linienverzeichnis Datei anzeigen"
        '
        'mDateiWoc
        '
        Me.mDateiWoc.Enabled = False
        Me.mDateiWoc.Image = CType(resources.GetObject("mDateiWoc.Image"), System.Drawing.Image)
        Me.mDateiWoc.Name = "mDateiWoc"
        Me.mDateiWoc.Size = New System.Drawing.Size(285, 22)
        Me.mDateiWoc.Text = "Wochenbericht Datei anzeigen"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(282, 6)
        '
        'mDateiPunktliste
        '
        Me.mDateiPunktliste.Enabled = False
        Me.mDateiPunktliste.Image = CType(resources.GetObject("mDateiPunktliste.Image"), System.Drawing.Image)
        Me.mDateiPunktliste.Name = "mDateiPunktliste"
        Me.mDateiPunktliste.Size = New System.Drawing.Size(285, 22)
        Me.mDateiPunktliste.Text = "Punktliste Datei anzeigen"
        '
        'mHilfe
        '
        Me.mHilfe.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.mHilfe.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mHilfeAnleitung, Me.mHilfeInfo, Me.mHilfeWebseite, Me.AufNeueVersionPrüfenToolStripMenuItem})
        Me.mHilfe.Name = "mHilfe"
        Me.mHilfe.Size = New System.Drawing.Size(44, 20)
        Me.mHilfe.Text = "Hilfe"
        '
        'mHilfeAnleitung
        '
        Me.mHilfeAnleitung.Name = "mHilfeAnleitung"
        Me.mHilfeAnleitung.Size = New System.Drawing.Size(202, 22)
        Me.mHilfeAnleitung.Text = "Anleitung"
        '
        'mHilfeInfo
        '
        Me.mHilfeInfo.Image = CType(resources.GetObject("mHilfeInfo.Image"), System.Drawing.Image)
        Me.mHilfeInfo.Name = "mHilfeInfo"
        Me.mHilfeInfo.Size = New System.Drawing.Size(202, 22)
        Me.mHilfeInfo.Text = "Programminfo"
        '
        'mHilfeWebseite
        '
        Me.mHilfeWebseite.Image = CType(resources.GetObject("mHilfeWebseite.Image"), System.Drawing.Image)
        Me.mHilfeWebseite.Name = "mHilfeWebseite"
        Me.mHilfeWebseite.Size = New System.Drawing.Size(202, 22)
        Me.mHilfeWebseite.Text = "ZALVETIX im Web"
        '
        'AufNeueVersionPrüfenToolStripMenuItem
        '
        Me.AufNeueVersionPrüfenToolStripMenuItem.Image = CType(resources.GetObject("AufNeueVersionPrüfenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AufNeueVersionPrüfenToolStripMenuItem.Name = "AufNeueVersionPrüfenToolStripMenuItem"
        Me.AufNeueVersionPrüfenToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.AufNeueVersionPrüfenToolStripMenuItem.Text = "Auf neue Version prüfen"
        '
        'ExtrasToolStripMenuItem
        '
        Me.ExtrasToolStripMenuItem.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ExtrasToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mExtrasOptionen})
        Me.ExtrasToolStripMenuItem.Name = "ExtrasToolStripMenuItem"
        Me.ExtrasToolStripMenuItem.Size = New System.Drawing.Size(49, 20)
        Me.ExtrasToolStripMenuItem.Text = "Extras"
        '
        'mExtrasOptionen
        '
        Me.mExtrasOptionen.Image = CType(resources.GetObject("mExtrasOptionen.Image"), System.Drawing.Image)
        Me.mExtrasOptionen.Name = "mExtrasOptionen"
        Me.mExtrasOptionen.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.mExtrasOptionen.Size = New System.Drawing.Size(180, 22)
        Me.mExtrasOptionen.Text = "Optionen"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Location = New System.Drawing.Point(8, 114)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Messdatendatei"
        '
        'txtMessdatendatei
        '
        Me.txtMessdatendatei.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMessdatendatei.Location = New System.Drawing.Point(8, 130)
        Me.txtMessdatendatei.Name = "txtMessdatendatei"
        Me.txtMessdatendatei.Size = New System.Drawing.Size(563, 23)
        Me.txtMessdatendatei.TabIndex = 2
        '
        'cmdBrowseMessdatendatei
        '
        Me.cmdBrowseMessdatendatei.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseMessdatendatei.Location = New System.Drawing.Point(587, 130)
        Me.cmdBrowseMessdatendatei.Name = "cmdBrowseMessdatendatei"
        Me.cmdBrowseMessdatendatei.Size = New System.Drawing.Size(24, 23)
        Me.cmdBrowseMessdatendatei.TabIndex = 3
        Me.cmdBrowseMessdatendatei.Text = "..."
        Me.cmdBrowseMessdatendatei.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Location = New System.Drawing.Point(8, 161)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(95, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Linienverlaufsdatei"
        '
        'txtLinienverlaufsdatei
        '
        Me.txtLinienverlaufsdatei.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLinienverlaufsdatei.Location = New System.Drawing.Point(8, 177)
        Me.txtLinienverlaufsdatei.Name = "txtLinienverlaufsdatei"
        Me.txtLinienverlaufsdatei.Size = New System.Drawing.Size(563, 23)
        Me.txtLinienverlaufsdatei.TabIndex = 4
        '
        'cmdBrowseLinienverlaufsdatei
        '
        Me.cmdBrowseLinienverlaufsdatei.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseLinienverlaufsdatei.Location = New System.Drawing.Point(587, 177)
        Me.cmdBrowseLinienverlaufsdatei.Name = "cmdBrowseLinienverlaufsdatei"
        Me.cmdBrowseLinienverlaufsdatei.Size = New System.Drawing.Size(24, 23)
        Me.cmdBrowseLinienverlaufsdatei.TabIndex = 5
        Me.cmdBrowseLinienverlaufsdatei.Text = "..."
        Me.cmdBrowseLinienverlaufsdatei.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 209)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(144, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Stelle für die Fehlergrenze Zs"
        '
        'cmbLand
        '
        Me.cmbLand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLand.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLand.FormattingEnabled = True
        Me.cmbLand.Location = New System.Drawing.Point(8, 224)
        Me.cmbLand.Name = "cmbLand"
        Me.cmbLand.Size = New System.Drawing.Size(563, 24)
        Me.cmbLand.TabIndex = 6
        '
        'lblVerzeichnis
        '
        Me.lblVerzeichnis.AutoSize = True
        Me.lblVerzeichnis.Location = New System.Drawing.Point(8, 66)
        Me.lblVerzeichnis.Name = "lblVerzeichnis"
        Me.lblVerzeichnis.Size = New System.Drawing.Size(111, 13)
        Me.lblVerzeichnis.TabIndex = 11
        Me.lblVerzeichnis.Text = "Verfahrensverzeichnis"
        '
        'txtVerzeichnis
        '
        Me.txtVerzeichnis.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVerzeichnis.Location = New System.Drawing.Point(8, 82)
        Me.txtVerzeichnis.Name = "txtVerzeichnis"
        Me.txtVerzeichnis.Size = New System.Drawing.Size(563, 23)
        Me.txtVerzeichnis.TabIndex = 0
        '
        'cmdBrowseVerzeichnis
        '
        Me.cmdBrowseVerzeichnis.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseVerzeichnis.Location = New System.Drawing.Point(587, 81)
        Me.cmdBrowseVerzeichnis.Name = "cmdBrowseVerzeichnis"
        Me.cmdBrowseVerzeichnis.Size = New System.Drawing.Size(24, 23)
        Me.cmdBrowseVerzeichnis.TabIndex = 1
        Me.cmdBrowseVerzeichnis.Text = "..."
        Me.cmdBrowseVerzeichnis.UseVisualStyleBackColor = True
        '
        'cmbFehlergrenzeSchleife
        '
        Me.cmbFehlergrenzeSchleife.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFehlergrenzeSchleife.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFehlergrenzeSchleife.FormattingEnabled = True
        Me.cmbFehlergrenzeSchleife.Location = New System.Drawing.Point(8, 273)
        Me.cmbFehlergrenzeSchleife.Name = "cmbFehlergrenzeSchleife"
        Me.cmbFehlergrenzeSchleife.Size = New System.Drawing.Size(563, 24)
        Me.cmbFehlergrenzeSchleife.TabIndex = 12
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 257)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(186, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Fehlergrenze für Zu und Zh (Ordnung)"
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(676, 330)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmbFehlergrenzeSchleife)
        Me.Controls.Add(Me.cmdBrowseVerzeichnis)
        Me.Controls.Add(Me.txtVerzeichnis)
        Me.Controls.Add(Me.lblVerzeichnis)
        Me.Controls.Add(Me.cmbLand)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdBrowseLinienverlaufsdatei)
        Me.Controls.Add(Me.txtLinienverlaufsdatei)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmdBrowseMessdatendatei)
        Me.Controls.Add(Me.txtMessdatendatei)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.sta)
        Me.Controls.Add(Me.tool)
        Me.Controls.Add(Me.m)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.m
        Me.Name = "FrmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Zalvetix"
        Me.tool.ResumeLayout(False)
        Me.tool.PerformLayout()
        Me.sta.ResumeLayout(False)
        Me.sta.PerformLayout()
        Me.m.ResumeLayout(False)
        Me.m.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
