' Stand-in for Windows' Notepad: a window that shows the text of the file it is given.
Imports System.Windows.Forms

Public Class NotePad
    Public Shared Sub Main(ByVal Args() As String)
        Dim text As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill,
                                      .Text = IO.File.ReadAllText(String.Join(" ", Args))}
        Dim window As New Form With {.Text = IO.Path.GetFileName(String.Join(" ", Args)) & " - Notepad", .Width = 640, .Height = 480}
        window.Controls.Add(text)
        Application.Run(window)
    End Sub
End Class
