<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmZuordnung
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmZuordnung))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtQuelldatei = New System.Windows.Forms.TextBox()
        Me.cmdBrowseQuelldatei = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtZielverzeichnis = New System.Windows.Forms.TextBox()
        Me.cmdBrowseZielverzeichnis = New System.Windows.Forms.Button()
        Me.cmdStart = New System.Windows.Forms.Button()
        Me.cmdProtokoll = New System.Windows.Forms.Button()
        Me.lblFehlerhinweis = New System.Windows.Forms.Label()
        Me.diaOpen = New System.Windows.Forms.OpenFileDialog()
        Me.diaDire = New System.Windows.Forms.FolderBrowserDialog()
        Me.cmdSchliessen = New System.Windows.Forms.Button()
        Me.cmdInfo = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(213, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Quelldateiname (Tagesdatei im Zwirnformat)"
        '
        'txtQuelldatei
        '
        Me.txtQuelldatei.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtQuelldatei.Location = New System.Drawing.Point(11, 24)
        Me.txtQuelldatei.Name = "txtQuelldatei"
        Me.txtQuelldatei.Size = New System.Drawing.Size(548, 23)
        Me.txtQuelldatei.TabIndex = 1
        '
        'cmdBrowseQuelldatei
        '
        Me.cmdBrowseQuelldatei.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseQuelldatei.Location = New System.Drawing.Point(558, 24)
        Me.cmdBrowseQuelldatei.Name = "cmdBrowseQuelldatei"
        Me.cmdBrowseQuelldatei.Size = New System.Drawing.Size(24, 23)
        Me.cmdBrowseQuelldatei.TabIndex = 2
        Me.cmdBrowseQuelldatei.Text = "..."
        Me.cmdBrowseQuelldatei.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(204, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Zielverzeichnis (Verzeichnis aller Arbeiten)"
        '
        'txtZielverzeichnis
        '
        Me.txtZielverzeichnis.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtZielverzeichnis.Location = New System.Drawing.Point(11, 78)
        Me.txtZielverzeichnis.Name = "txtZielverzeichnis"
        Me.txtZielverzeichnis.Size = New System.Drawing.Size(548, 23)
        Me.txtZielverzeichnis.TabIndex = 4
        '
        'cmdBrowseZielverzeichnis
        '
        Me.cmdBrowseZielverzeichnis.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseZielverzeichnis.Location = New System.Drawing.Point(558, 78)
        Me.cmdBrowseZielverzeichnis.Name = "cmdBrowseZielverzeichnis"
        Me.cmdBrowseZielverzeichnis.Size = New System.Drawing.Size(24, 23)
        Me.cmdBrowseZielverzeichnis.TabIndex = 5
        Me.cmdBrowseZielverzeichnis.Text = "..."
        Me.cmdBrowseZielverzeichnis.UseVisualStyleBackColor = True
        '
        'cmdStart
        '
        Me.cmdStart.Image = CType(resources.GetObject("cmdStart.Image"), System.Drawing.Image)
        Me.cmdStart.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdStart.Location = New System.Drawing.Point(11, 117)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.Size = New System.Drawing.Size(75, 42)
        Me.cmdStart.TabIndex = 6
        Me.cmdStart.Text = "Start"
        Me.cmdStart.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdStart.UseVisualStyleBackColor = True
        '
        'cmdProtokoll
        '
        Me.cmdProtokoll.Enabled = False
        Me.cmdProtokoll.Image = CType(resources.GetObject("cmdProtokoll.Image"), System.Drawing.Image)
        Me.cmdProtokoll.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdProtokoll.Location = New System.Drawing.Point(92, 117)
        Me.cmdProtokoll.Name = "cmdProtokoll"
        Me.cmdProtokoll.Size = New System.Drawing.Size(75, 42)
        Me.cmdProtokoll.TabIndex = 7
        Me.cmdProtokoll.Text = "Protokoll"
        Me.cmdProtokoll.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdProtokoll.UseVisualStyleBackColor = True
        '
        'lblFehlerhinweis
        '
        Me.lblFehlerhinweis.AutoSize = True
        Me.lblFehlerhinweis.ForeColor = System.Drawing.Color.Red
        Me.lblFehlerhinweis.Location = New System.Drawing.Point(174, 132)
        Me.lblFehlerhinweis.Name = "lblFehlerhinweis"
        Me.lblFehlerhinweis.Size = New System.Drawing.Size(210, 13)
        Me.lblFehlerhinweis.TabIndex = 8
        Me.lblFehlerhinweis.Text = "Es sind Fehler aufgetreten. Siehe Protokoll."
        Me.lblFehlerhinweis.Visible = False
        '
        'diaOpen
        '
        Me.diaOpen.FileName = "OpenFileDialog1"
        '
        'cmdSchliessen
        '
        Me.cmdSchliessen.Image = CType(resources.GetObject("cmdSchliessen.Image"), System.Drawing.Image)
        Me.cmdSchliessen.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdSchliessen.Location = New System.Drawing.Point(507, 117)
        Me.cmdSchliessen.Name = "cmdSchliessen"
        Me.cmdSchliessen.Size = New System.Drawing.Size(75, 42)
        Me.cmdSchliessen.TabIndex = 9
        Me.cmdSchliessen.Text = "Schließen"
        Me.cmdSchliessen.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdSchliessen.UseVisualStyleBackColor = True
        '
        'cmdInfo
        '
        Me.cmdInfo.Image = CType(resources.GetObject("cmdInfo.Image"), System.Drawing.Image)
        Me.cmdInfo.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdInfo.Location = New System.Drawing.Point(426, 117)
        Me.cmdInfo.Name = "cmdInfo"
        Me.cmdInfo.Size = New System.Drawing.Size(75, 42)
        Me.cmdInfo.TabIndex = 10
        Me.cmdInfo.Text = "Info"
        Me.cmdInfo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdInfo.UseVisualStyleBackColor = True
        '
        'frmZuordnung
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.1!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(592, 170)
        Me.Controls.Add(Me.cmdInfo)
        Me.Controls.Add(Me.cmdSchliessen)
        Me.Controls.Add(Me.lblFehlerhinweis)
        Me.Controls.Add(Me.cmdProtokoll)
        Me.Controls.Add(Me.cmdStart)
        Me.Controls.Add(Me.cmdBrowseZielverzeichnis)
        Me.Controls.Add(Me.txtZielverzeichnis)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmdBrowseQuelldatei)
        Me.Controls.Add(Me.txtQuelldatei)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "frmZuordnung"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Datenzuordnung der Tagesdaten zu den Arbeitsdaten"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents txtQuelldatei As TextBox
    Friend WithEvents cmdBrowseQuelldatei As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents txtZielverzeichnis As TextBox
    Friend WithEvents cmdBrowseZielverzeichnis As Button
    Friend WithEvents cmdStart As Button
    Friend WithEvents cmdProtokoll As Button
    Friend WithEvents lblFehlerhinweis As Label
    Friend WithEvents diaOpen As OpenFileDialog
    Friend WithEvents diaDire As FolderBrowserDialog
    Friend WithEvents cmdSchliessen As Button
    Friend WithEvents cmdInfo As Button
End Class
