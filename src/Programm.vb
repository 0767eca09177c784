''' <summary>
''' The start: shows the default instance of FrmMain as the main form.
''' </summary>
Module Programm

    <STAThread()>
    Sub Main()
        Application.EnableVisualStyles()
        Application.Run(FrmMain)
    End Sub

End Module
