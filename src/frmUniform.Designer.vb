<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmUniform
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmUniform))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtQuelldatei = New System.Windows.Forms.TextBox()
        Me.cmdBrowseQuelldatei = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtZieldatei = New System.Windows.Forms.TextBox()
        Me.cmdBrowseZieldatei = New System.Windows.Forms.Button()
        Me.cmdStart = New System.Windows.Forms.Button()
        Me.diaOpen = New System.Windows.Forms.OpenFileDialog()
        Me.diaSave = New System.Windows.Forms.SaveFileDialog()
        Me.cmdProtokoll = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbQuelldateiFormat = New System.Windows.Forms.ComboBox()
        Me.cmdQuelldatei = New System.Windows.Forms.Button()
        Me.cmdZieldatei = New System.Windows.Forms.Button()
        Me.cmdSchliessen = New System.Windows.Forms.Button()
        Me.rtfFehlerhinweis = New System.Windows.Forms.RichTextBox()
        Me.cmdInfo = New System.Windows.Forms.Button()
        Me.diaDire = New System.Windows.Forms.FolderBrowserDialog()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 60)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(186, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Quelldateiname (Geräterohdatendatei)"
        '
        'txtQuelldatei
        '
        Me.txtQuelldatei.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtQuelldatei.Location = New System.Drawing.Point(11, 76)
        Me.txtQuelldatei.Name = "txtQuelldatei"
        Me.txtQuelldatei.Size = New System.Drawing.Size(606, 23)
        Me.txtQuelldatei.TabIndex = 1
        '
        'cmdBrowseQuelldatei
        '
        Me.cmdBrowseQuelldatei.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseQuelldatei.Location = New System.Drawing.Point(613, 76)
        Me.cmdBrowseQuelldatei.Name = "cmdBrowseQuelldatei"
        Me.cmdBrowseQuelldatei.Size = New System.Drawing.Size(24, 23)
        Me.cmdBrowseQuelldatei.TabIndex = 2
        Me.cmdBrowseQuelldatei.Text = "..."
        Me.cmdBrowseQuelldatei.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 114)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(206, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Zieldateiname (Tagesdatei im Zwirnformat)"
        '
        'txtZieldatei
        '
        Me.txtZieldatei.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtZieldatei.Location = New System.Drawing.Point(11, 130)
        Me.txtZieldatei.Name = "txtZieldatei"
        Me.txtZieldatei.Size = New System.Drawing.Size(606, 23)
        Me.txtZieldatei.TabIndex = 4
        '
        'cmdBrowseZieldatei
        '
        Me.cmdBrowseZieldatei.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseZieldatei.Location = New System.Drawing.Point(613, 130)
        Me.cmdBrowseZieldatei.Name = "cmdBrowseZieldatei"
        Me.cmdBrowseZieldatei.Size = New System.Drawing.Size(24, 23)
        Me.cmdBrowseZieldatei.TabIndex = 5
        Me.cmdBrowseZieldatei.Text = "..."
        Me.cmdBrowseZieldatei.UseVisualStyleBackColor = True
        '
        'cmdStart
        '
        Me.cmdStart.Image = CType(resources.GetObject("cmdStart.Image"), System.Drawing.Image)
        Me.cmdStart.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdStart.Location = New System.Drawing.Point(11, 169)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.Size = New System.Drawing.Size(75, 42)
        Me.cmdStart.TabIndex = 6
        Me.cmdStart.Text = "Start"
        Me.cmdStart.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdStart.UseVisualStyleBackColor = True
        '
        'diaOpen
        '
        Me.diaOpen.FileName = "OpenFileDialog1"
        '
        'cmdProtokoll
        '
        Me.cmdProtokoll.Enabled = False
        Me.cmdProtokoll.Image = CType(resources.GetObject("cmdProtokoll.Image"), System.Drawing.Image)
        Me.cmdProtokoll.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdProtokoll.Location = New System.Drawing.Point(254, 169)
        Me.cmdProtokoll.Name = "cmdProtokoll"
        Me.cmdProtokoll.Size = New System.Drawing.Size(75, 42)
        Me.cmdProtokoll.TabIndex = 7
        Me.cmdProtokoll.TabStop = False
        Me.cmdProtokoll.Text = "Protokoll"
        Me.cmdProtokoll.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdProtokoll.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(133, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Datenformat der Quelldatei"
        '
        'cmbQuelldateiFormat
        '
        Me.cmbQuelldateiFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbQuelldateiFormat.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbQuelldateiFormat.FormattingEnabled = True
        Me.cmbQuelldateiFormat.Items.AddRange(New Object() {"", "Leica NA3000", "Leica NA3003", "Leica DNA03 / LS15", "Zeiss M5", "Zeiss Rec500"})
        Me.cmbQuelldateiFormat.Location = New System.Drawing.Point(11, 24)
        Me.cmbQuelldateiFormat.Name = "cmbQuelldateiFormat"
        Me.cmbQuelldateiFormat.Size = New System.Drawing.Size(157, 24)
        Me.cmbQuelldateiFormat.TabIndex = 0
        '
        'cmdQuelldatei
        '
        Me.cmdQuelldatei.Image = CType(resources.GetObject("cmdQuelldatei.Image"), System.Drawing.Image)
        Me.cmdQuelldatei.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdQuelldatei.Location = New System.Drawing.Point(92, 169)
        Me.cmdQuelldatei.Name = "cmdQuelldatei"
        Me.cmdQuelldatei.Size = New System.Drawing.Size(75, 42)
        Me.cmdQuelldatei.TabIndex = 12
        Me.cmdQuelldatei.Text = "Quelldatei"
        Me.cmdQuelldatei.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdQuelldatei.UseVisualStyleBackColor = True
        '
        'cmdZieldatei
        '
        Me.cmdZieldatei.Enabled = False
        Me.cmdZieldatei.Image = CType(resources.GetObject("cmdZieldatei.Image"), System.Drawing.Image)
        Me.cmdZieldatei.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdZieldatei.Location = New System.Drawing.Point(173, 169)
        Me.cmdZieldatei.Name = "cmdZieldatei"
        Me.cmdZieldatei.Size = New System.Drawing.Size(75, 42)
        Me.cmdZieldatei.TabIndex = 13
        Me.cmdZieldatei.Text = "Zieldatei"
        Me.cmdZieldatei.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdZieldatei.UseVisualStyleBackColor = True
        '
        'cmdSchliessen
        '
        Me.cmdSchliessen.Image = CType(resources.GetObject("cmdSchliessen.Image"), System.Drawing.Image)
        Me.cmdSchliessen.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdSchliessen.Location = New System.Drawing.Point(562, 169)
        Me.cmdSchliessen.Name = "cmdSchliessen"
        Me.cmdSchliessen.Size = New System.Drawing.Size(75, 42)
        Me.cmdSchliessen.TabIndex = 15
        Me.cmdSchliessen.Text = "Schließen"
        Me.cmdSchliessen.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdSchliessen.UseVisualStyleBackColor = True
        '
        'rtfFehlerhinweis
        '
        Me.rtfFehlerhinweis.BackColor = System.Drawing.SystemColors.Control
        Me.rtfFehlerhinweis.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtfFehlerhinweis.ForeColor = System.Drawing.Color.Red
        Me.rtfFehlerhinweis.Location = New System.Drawing.Point(341, 171)
        Me.rtfFehlerhinweis.Name = "rtfFehlerhinweis"
        Me.rtfFehlerhinweis.Size = New System.Drawing.Size(134, 39)
        Me.rtfFehlerhinweis.TabIndex = 16
        Me.rtfFehlerhinweis.Text = "Es sind Fehler aufgetreten." & Global.Microsoft.VisualBasic.ChrW(10) & "Siehe Protokoll."
        Me.rtfFehlerhinweis.Visible = False
        '
        'cmdInfo
        '
        Me.cmdInfo.Image = CType(resources.GetObject("cmdInfo.Image"), System.Drawing.Image)
        Me.cmdInfo.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdInfo.Location = New System.Drawing.Point(481, 169)
        Me.cmdInfo.Name = "cmdInfo"
        Me.cmdInfo.Size = New System.Drawing.Size(75, 42)
        Me.cmdInfo.TabIndex = 17
        Me.cmdInfo.Text = "Info"
        Me.cmdInfo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdInfo.UseVisualStyleBackColor = True
        '
        'FrmUniform
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.1!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(649, 222)
        Me.Controls.Add(Me.cmdInfo)
        Me.Controls.Add(Me.rtfFehlerhinweis)
        Me.Controls.Add(Me.cmdSchliessen)
        Me.Controls.Add(Me.cmdZieldatei)
        Me.Controls.Add(Me.cmdQuelldatei)
        Me.Controls.Add(Me.cmbQuelldateiFormat)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdProtokoll)
        Me.Controls.Add(Me.cmdStart)
        Me.Controls.Add(Me.cmdBrowseZieldatei)
        Me.Controls.Add(Me.txtZieldatei)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmdBrowseQuelldatei)
        Me.Controls.Add(Me.txtQuelldatei)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "frmUniform"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Datenumsetzung vom Geräterohdatenformat in das Zwirnformat"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtQuelldatei As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowseQuelldatei As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtZieldatei As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowseZieldatei As System.Windows.Forms.Button

    Friend WithEvents cmdStart As System.Windows.Forms.Button
    Friend WithEvents diaOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents diaSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents cmdProtokoll As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbQuelldateiFormat As System.Windows.Forms.ComboBox
   
    Friend WithEvents cmdQuelldatei As System.Windows.Forms.Button
    Friend WithEvents cmdZieldatei As System.Windows.Forms.Button
    Friend WithEvents cmdSchliessen As System.Windows.Forms.Button
    Friend WithEvents rtfFehlerhinweis As System.Windows.Forms.RichTextBox

    Friend WithEvents cmdInfo As System.Windows.Forms.Button

    Friend WithEvents diaDire As System.Windows.Forms.FolderBrowserDialog
End Class
