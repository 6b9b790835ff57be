' Stand-in for Windows' explorer.exe, a host program that Linux lacks: "explorer.exe <folder>" opens a window that
' lists the files and folders in that folder.
Imports System.IO
Imports System.Windows.Forms

Module Program
    Sub Main(ByVal args As String())
        Dim folder As String = If(args.Length > 0, args(0), Directory.GetCurrentDirectory())
        Dim list As New ListBox With {.Dock = DockStyle.Fill, .Sorted = True}
        For Each entry As String In Directory.GetFileSystemEntries(folder)
            list.Items.Add(Path.GetFileName(entry))
        Next
        Dim window As New Form With {.Text = folder, .Width = 500, .Height = 350}
        window.Controls.Add(list)
        Application.Run(window)
    End Sub
End Module
