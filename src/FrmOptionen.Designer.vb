<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmOptionen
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmOptionen))
        Me.tab1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdBrowseEditor = New System.Windows.Forms.Button()
        Me.txtEditor = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdBrowseSchluesseldatei = New System.Windows.Forms.Button()
        Me.txtSchluesseldatei = New System.Windows.Forms.TextBox()
        Me.cmdAbbrechen = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.ChkUpdateprüfung = New System.Windows.Forms.CheckBox()
        Me.tab1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tab1
        '
        Me.tab1.Controls.Add(Me.TabPage1)
        Me.tab1.Location = New System.Drawing.Point(0, 0)
        Me.tab1.Name = "tab1"
        Me.tab1.SelectedIndex = 0
        Me.tab1.Size = New System.Drawing.Size(585, 183)
        Me.tab1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.ChkUpdateprüfung)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.cmdBrowseEditor)
        Me.TabPage1.Controls.Add(Me.txtEditor)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.cmdBrowseSchluesseldatei)
        Me.TabPage1.Controls.Add(Me.txtSchluesseldatei)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(577, 157)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Allgemein"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 7)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(264, 13)
        Me.Label6.TabIndex = 19
        Me.Label6.Text = "Schlüsseldaten (Datenbankname oder Textdateiname)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 306)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(81, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Grafikprogramm"
        '
        'cmdBrowseEditor
        '
        Me.cmdBrowseEditor.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseEditor.Location = New System.Drawing.Point(542, 73)
        Me.cmdBrowseEditor.Name = "cmdBrowseEditor"
        Me.cmdBrowseEditor.Size = New System.Drawing.Size(24, 23)
        Me.cmdBrowseEditor.TabIndex = 5
        Me.cmdBrowseEditor.Text = "..."
        Me.cmdBrowseEditor.UseVisualStyleBackColor = True
        '
        'txtEditor
        '
        Me.txtEditor.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEditor.Location = New System.Drawing.Point(11, 73)
        Me.txtEditor.Name = "txtEditor"
        Me.txtEditor.Size = New System.Drawing.Size(535, 23)
        Me.txtEditor.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(34, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Editor"
        '
        'cmdBrowseSchluesseldatei
        '
        Me.cmdBrowseSchluesseldatei.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseSchluesseldatei.Location = New System.Drawing.Point(542, 23)
        Me.cmdBrowseSchluesseldatei.Name = "cmdBrowseSchluesseldatei"
        Me.cmdBrowseSchluesseldatei.Size = New System.Drawing.Size(24, 23)
        Me.cmdBrowseSchluesseldatei.TabIndex = 2
        Me.cmdBrowseSchluesseldatei.Text = "..."
        Me.cmdBrowseSchluesseldatei.UseVisualStyleBackColor = True
        '
        'txtSchluesseldatei
        '
        Me.txtSchluesseldatei.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSchluesseldatei.Location = New System.Drawing.Point(11, 23)
        Me.txtSchluesseldatei.Name = "txtSchluesseldatei"
        Me.txtSchluesseldatei.Size = New System.Drawing.Size(535, 23)
        Me.txtSchluesseldatei.TabIndex = 1
        '
        'cmdAbbrechen
        '
        Me.cmdAbbrechen.Image = CType(resources.GetObject("cmdAbbrechen.Image"), System.Drawing.Image)
        Me.cmdAbbrechen.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdAbbrechen.Location = New System.Drawing.Point(511, 210)
        Me.cmdAbbrechen.Name = "cmdAbbrechen"
        Me.cmdAbbrechen.Size = New System.Drawing.Size(74, 42)
        Me.cmdAbbrechen.TabIndex = 1
        Me.cmdAbbrechen.Text = "Schließen"
        Me.cmdAbbrechen.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAbbrechen.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Image = CType(resources.GetObject("cmdOk.Image"), System.Drawing.Image)
        Me.cmdOk.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdOk.Location = New System.Drawing.Point(432, 210)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(74, 42)
        Me.cmdOk.TabIndex = 2
        Me.cmdOk.Text = "OK"
        Me.cmdOk.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'ChkUpdateprüfung
        '
        Me.ChkUpdateprüfung.AutoSize = True
        Me.ChkUpdateprüfung.Checked = True
        Me.ChkUpdateprüfung.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkUpdateprüfung.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkUpdateprüfung.Location = New System.Drawing.Point(11, 119)
        Me.ChkUpdateprüfung.Name = "ChkUpdateprüfung"
        Me.ChkUpdateprüfung.Size = New System.Drawing.Size(408, 17)
        Me.ChkUpdateprüfung.TabIndex = 22
        Me.ChkUpdateprüfung.Text = "bei jedem Programmstart auf eine neue Version prüfen und ggf. Hinweis anzeigen"
        Me.ChkUpdateprüfung.UseVisualStyleBackColor = True
        '
        'FrmOptionen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(592, 278)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdAbbrechen)
        Me.Controls.Add(Me.tab1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "FrmOptionen"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Optionen"
        Me.tab1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tab1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents cmdAbbrechen As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdBrowseSchluesseldatei As System.Windows.Forms.Button
    Friend WithEvents txtSchluesseldatei As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowseEditor As System.Windows.Forms.Button
    Friend WithEvents txtEditor As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As Windows.Forms.Label
    Friend WithEvents Label4 As Windows.Forms.Label
    Friend WithEvents Label6 As Windows.Forms.Label
    Friend WithEvents ChkUpdateprüfung As Windows.Forms.CheckBox
End Class
