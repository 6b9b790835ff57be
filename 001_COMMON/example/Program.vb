''' <summary>
''' Example program of the 001_COMMON library: it opens the library's forms and calls its classes as the data-entry
''' program that uses it would. It runs in the folder that holds data/ and census/ (its output folder).
''' </summary>
Module Program
    <STAThread()>
    Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New frmExampleMain())
    End Sub
End Module
