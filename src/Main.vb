Imports System.IO

''' <summary>
''' The program's start, and what all its parts share: the texts in the chosen language and the
''' settings kept across runs, both in the program's folder.
''' </summary>
Module Main
    Public mTranslator As New Translator(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Languages"))
    Public gSettings As New Settings(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Settings.xml"))

    Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New frmMain)
        gSettings.Save()
    End Sub
End Module
