Imports System.IO
Imports SYVERIO.Applicazioni

Public Class ProvaSetupXML
    Inherits ProvaInCartella

    ''' <summary>
    ''' The settings file is this path plus ".xml", as the last test shows.
    ''' </summary>
    Private ReadOnly Programma As String = Path.Combine(Cartella, "prog.exe")

    <Fact>
    Public Sub UnaChiaveScrittaSiRilegge()
        Dim Setup As New SetupXML(Programma)
        Setup.ScriviChiave("Db", "Server", "locale")
        Assert.Equal("locale", Setup.LeggiChiave("Db", "Server"))
        ' A new instance reads only from the file, so this proves the value was saved. The default
        ' "altro" is ignored because the key exists.
        Assert.Equal("locale", New SetupXML(Programma).LeggiChiave("Db", "Server", "altro"))
    End Sub

    <Fact>
    Public Sub LaStessaChiaveInDueSezioniRestaSeparata()
        Dim Setup As New SetupXML(Programma)
        ' Numbers go in and come back as text. Rewriting A's key replaces its value and leaves B's
        ' key alone.
        Setup.ScriviChiave("A", "Chiave", 1)
        Setup.ScriviChiave("B", "Chiave", 2)
        Setup.ScriviChiave("A", "Chiave", 3)
        Setup = New SetupXML(Programma)
        Assert.Equal("3", Setup.LeggiChiave("A", "Chiave"))
        Assert.Equal("2", Setup.LeggiChiave("B", "Chiave"))
    End Sub

    <Fact>
    Public Sub UnaChiaveMancanteDaIlDefault()
        Dim Setup As New SetupXML(Programma)
        ' A missing key gives back its default as text, both before its section exists and after
        ' the section has another key.
        Assert.Equal("5", Setup.LeggiChiave("A", "Chiave", 5))
        Setup.ScriviChiave("A", "Altra", "x")
        Assert.Equal("5", Setup.LeggiChiave("A", "Chiave", 5))
    End Sub

    <Fact>
    Public Sub UnNomeConApostrofiEVirgoletteSiScriveRileggeEdElimina()
        Dim Setup As New SetupXML(Programma)
        ' Names with apostrophes, and one with both kinds of quotes, must survive writing,
        ' deleting and rereading from the file.
        Setup.ScriviChiave("Generale.D'Angelo", "L'ultima", "x")
        Setup.ScriviChiave("Generale.D'Angelo", "Detta ""l'altra""", "y")
        Setup.EliminaChiave("Generale.D'Angelo", "L'ultima")
        Setup = New SetupXML(Programma)
        ' A deleted key, read without a default, comes back as String.Empty.
        Assert.Equal(String.Empty, Setup.LeggiChiave("Generale.D'Angelo", "L'ultima"))
        Assert.Equal("y", Setup.LeggiChiave("Generale.D'Angelo", "Detta ""l'altra"""))
    End Sub

    <Fact>
    Public Sub UnaChiaveEliminataSparisceDalFile()
        Dim Setup As New SetupXML(Programma)
        Setup.ScriviChiave("A", "Chiave", "x")
        Setup.ScriviChiave("A", "Resta", "y")
        Setup.EliminaChiave("A", "Chiave")
        Setup = New SetupXML(Programma)
        Assert.Equal(String.Empty, Setup.LeggiChiave("A", "Chiave"))
        Assert.Equal("y", Setup.LeggiChiave("A", "Resta"))
    End Sub

    <Fact>
    Public Sub UnFileNonXMLVieneMessoDaParteEIlNuovoRipartePulito()
        ' The constructor keeps unreadable content unchanged in a ".xml.err" copy and records the
        ' event in ".xml.log". It then starts a fresh file that accepts writes and reads.
        File.WriteAllText(Programma & ".xml", "non è XML")
        Dim Setup As New SetupXML(Programma)
        Assert.Equal("non è XML", File.ReadAllText(Programma & ".xml.err"))
        Assert.True(File.Exists(Programma & ".xml.log"))
        Setup.ScriviChiave("A", "Chiave", "x")
        Assert.Equal("x", New SetupXML(Programma).LeggiChiave("A", "Chiave"))
    End Sub

End Class
