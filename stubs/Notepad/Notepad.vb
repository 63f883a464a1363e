' Stand-in for Windows' Notepad: shows, read-only, the text file named on its command line.
Module Notepad

    <STAThread()> _
    Public Sub Main(ByVal Argomenti As String())
        Dim Testo As New TextBox
        Testo.Multiline = True
        Testo.ReadOnly = True
        Testo.ScrollBars = ScrollBars.Both
        Testo.WordWrap = False
        Testo.Dock = DockStyle.Fill
        Testo.Text = IO.File.ReadAllText(Argomenti(0), System.Text.Encoding.Default)

        Dim Finestra As New Form
        Finestra.Text = Argomenti(0) & " - Notepad"
        Finestra.Size = New Drawing.Size(640, 400)
        Finestra.Controls.Add(Testo)
        Application.Run(Finestra)
    End Sub

End Module
