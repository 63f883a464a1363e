Imports System.IO
Imports SYVERIO.Logging

Public Class ProvaLogTestuale
    Inherits ProvaInCartella

    ''' <summary>
    ''' The file sits in the test's own temporary folder, so every test starts with no log.
    ''' </summary>
    Private ReadOnly NomeLog As String = Path.Combine(Cartella, "prova.log")

    <Fact>
    Public Sub UnaRigaPortaDataOraETesto()
        Dim Log As New LogTestuale(NomeLog, 100)
        Log.Scrivi("primo")
        ' A line is a word, today's short date, a time, a tab and then the text written.
        Assert.Matches("^\w+ " & Regex.Escape(Today.ToShortDateString()) & " \S+.*" & vbTab & "primo$", File.ReadAllLines(NomeLog)(0))
    End Sub

    <Fact>
    Public Sub LIntestazioneEScrittaUnaVoltaInCima()
        Dim Log As New LogTestuale(NomeLog, 100, "Intestazione")
        Log.Scrivi("primo")
        Log.Scrivi("secondo")
        Dim Righe As String() = File.ReadAllLines(NomeLog)
        ' The header plus two written lines gives three. A header repeated on each write would
        ' give five.
        Assert.Equal(3, Righe.Length)
        Assert.Equal("Intestazione", Righe(0))
    End Sub

    <Fact>
    Public Sub AlLimiteIlFileVieneTagliatoEMantieneLIntestazione()
        ' With a limit of 1 the test expects the file to stay under 1024 bytes after the cut.
        Dim Log As New LogTestuale(NomeLog, 1, "Intestazione")
        Dim Riorganizzazioni As Integer = 0
        AddHandler Log.Riorganizzato, Sub(s, e) Riorganizzazioni += 1
        Dim Riga As Integer = 0
        ' The test writes numbered lines until the first Riorganizzato event. The newest line must
        ' survive the cut and the first one must be gone.
        Do While Riorganizzazioni = 0
            Riga += 1
            Log.Scrivi("riga " & Riga)
        Loop
        Dim Righe As String() = File.ReadAllLines(NomeLog)
        Assert.True(New FileInfo(NomeLog).Length < 1024)
        Assert.Equal("Intestazione", Righe(0))
        Assert.EndsWith(vbTab & "riga " & Riga, Righe(Righe.Length - 1))
        Assert.DoesNotContain(Righe, Function(r) r.EndsWith(vbTab & "riga 1"))
        ' The cut resumes on a whole line.
        Assert.All(Righe.Skip(1), Sub(r) Assert.Matches("^\w+ " & Regex.Escape(Today.ToShortDateString()) & " ", r))
    End Sub

    <Fact>
    Public Sub CancellaTogliIlFileEAvvisaSoloSeCEra()
        Dim Log As New LogTestuale(NomeLog, 100)
        Dim Cancellazioni As Integer = 0
        AddHandler Log.Cancellato, Sub(s, e) Cancellazioni += 1
        Log.Scrivi("primo")
        Log.Cancella()
        Assert.False(File.Exists(NomeLog))
        ' The second Cancella finds no file and raises no event, so the count stays at 1.
        Log.Cancella()
        Assert.Equal(1, Cancellazioni)
    End Sub

End Class
