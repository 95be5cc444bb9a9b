' Stand-in for Pocket Word (pword.exe), the device's text editor, in which CFSync opens the sync
' log. This plain program shows the text file given on its command line in a window.
Module Viewer

    Public Sub Main(ByVal args As String())
        Dim frm As New Form With {.Text = IO.Path.GetFileName(args(0)) & " - Pocket Word", .ClientSize = New Drawing.Size(240, 268)}
        frm.Controls.Add(New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill,
                                          .Text = IO.File.ReadAllText(args(0))})
        Application.Run(frm)
    End Sub

End Module
