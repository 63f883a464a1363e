Imports System.Globalization
Imports System.IO
Imports System.Threading

''' <summary>
''' The window's jobs, with the program started by modGenerale.Main on a thread of its own and its
''' settings and logs beside the test program.
''' </summary>
Public Class ProvaFinestra
    Implements IDisposable

    ''' <summary>
    ''' The program's settings file Tests.exe.xml and its error log Tests.exe.log live here, beside
    ''' the test program.
    ''' </summary>
    Private ReadOnly Cartella As String = Application.StartupPath
    Private Programma As Thread

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this clearing gives every test fresh settings
    ''' and no old logs.
    ''' </summary>
    Public Sub New()
        ' The empty CPU.log folder left by the error test has to go first, since File.Delete
        ' cannot remove a folder.
        If Directory.Exists(Path.Combine(Cartella, "CPU.log")) Then Directory.Delete(Path.Combine(Cartella, "CPU.log"))
        For Each Nome As String In New String() {"CPU.log", "RAM.log", "Tests.exe.xml", "Tests.exe.log"}
            File.Delete(Path.Combine(Cartella, Nome))
        Next
    End Sub

    ''' <summary>
    ''' Closes the program after each test, so the next test's Avvia finds no form still open.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Chiudi()
    End Sub

    ''' <summary>
    ''' Runs Main on an STA thread, as WinForms needs. The thread is a background thread, so a
    ''' program that hangs cannot keep the test process alive.
    ''' </summary>
    Private Function Avvia() As frmDati
        Programma = New Thread(AddressOf modGenerale.Main)
        Programma.SetApartmentState(ApartmentState.STA)
        Programma.IsBackground = True
        Programma.Start()
        Dim Fine As Date = Now.AddSeconds(10)
        ' OpenForms covers the whole process, so it sees the window made on the other thread. The
        ' loop polls every 20 ms for up to 10 s; if no form has appeared by then, OpenForms(0)
        ' throws.
        Do While Application.OpenForms.Count = 0 AndAlso Now < Fine
            Thread.Sleep(20)
        Loop
        Thread.Sleep(300)
        Return CType(Application.OpenForms(0), frmDati)
    End Function

    Private Sub Chiudi()
        If Programma Is Nothing Then Return
        ' ToArray takes a copy first, because each Close removes its form from OpenForms while the
        ' loop runs.
        For Each Aperta As Form In Application.OpenForms.Cast(Of Form).ToArray()
            Aperta.Invoke(New MethodInvoker(AddressOf Aperta.Close))
        Next
        ' Waiting up to 5 s lets Main finish, and with it the saving of the settings that
        ' AllaChiusuraLeScelteSonoSalvatePerLUtente reads back. Clearing Programma makes the later
        ' Dispose do nothing.
        Programma.Join(5000)
        Programma = Nothing
    End Sub

    ' Runs an action on the window's own thread, as a user's click or key would.
    Private Shared Sub Esegui(ByVal Finestra As frmDati, ByVal Azione As Action)
        ' Invoke waits for the action to finish, so the assertions after it see its effects.
        Finestra.Invoke(Azione)
    End Sub

    <Fact>
    Public Sub AllAvvioMostraLaRAMInstallata()
        Dim Finestra As frmDati = Avvia()
        Thread.Sleep(1200)
        Assert.True(Finestra.Visible)
        ' The value must start with a nonzero digit, use commas as group separators and have two
        ' decimals, e.g. "16,025.79 MB".
        Assert.Matches("^[1-9][0-9,]*\.\d\d MB$", Finestra.lblRAMTotale.Text)
    End Sub

    <Fact>
    Public Sub IlCaricoCPUAppareNellaLabelENellIcona()
        Dim Finestra As frmDati = Avvia()
        ' Keeps one core busy so that the load, and with it the icon, moves.
        Dim Fine As Date = Now.AddSeconds(3)
        ' This busy loop holds one core until 3 s after start. The check at 2.5 s falls inside
        ' that span, so the load cannot read "0.00 %".
        Dim Carico As New Thread(Sub()
                                     Do While Now < Fine
                                     Loop
                                 End Sub)
        Carico.Start()
        Thread.Sleep(2500)
        Assert.Matches("^\d+\.\d\d %$", Finestra.lblPercentualeCaricoCPU.Text)
        Assert.NotEqual("0.00 %", Finestra.lblPercentualeCaricoCPU.Text)
        Assert.NotNull(Finestra.niCPU.Icon)
        ' The tray tooltip carries a whole percent, e.g. "Carico CPU: 37%".
        Assert.Matches("^Carico CPU: \d+%$", Finestra.niCPU.Text)
    End Sub

    <Fact>
    Public Sub LaRAMInUsoTornaConTotaleUsataELibera()
        Dim Finestra As frmDati = Avvia()
        Thread.Sleep(1500)
        ' The labels are parsed in the current culture, the same one the window formats them in.
        Dim Mega = Function(Testo As String) Double.Parse(Testo.Replace(" MB", ""), CultureInfo.CurrentCulture)
        Dim Totale As Double = Mega(Finestra.lblRAMTotale.Text)
        Dim Usata As Double = Mega(Finestra.lblRAMInUso.Text)
        Dim Libera As Double = Mega(Finestra.lblRAMLibera.Text)
        ' Each of the three labels is rounded to two decimals, so it is off by at most 0.005. The
        ' sum check can then be off by at most 0.015, which is inside the 0.02 margin.
        Assert.InRange(Usata + Libera, Totale - 0.02, Totale + 0.02)
        Dim Percentuale As Double = Double.Parse(Finestra.lblPercentualeRAMInUso.Text.Replace(" %", ""), CultureInfo.CurrentCulture)
        Assert.InRange(Percentuale, Usata / Totale * 100 - 1, Usata / Totale * 100 + 1)
        Assert.NotNull(Finestra.niRAM.Icon)
        Assert.Matches("^RAM in uso: \d+%$", Finestra.niRAM.Text)
    End Sub

    <Fact>
    Public Sub LaTraduzioneIngleseSostituisceITestiItaliani()
        Dim Finestra As frmDati = Avvia()
        ' The ampersand marks the menu's access key, so it belongs in the expected text.
        Assert.Equal("&Options", Finestra.miOpzioni.Text)
        Assert.Equal("CPU load:", Finestra.lblDescrPercentualeCaricoCPU.Text)
        Assert.Equal("Ver " & Application.ProductVersion, Finestra.lblVersione.Text)
    End Sub

    <Fact>
    Public Sub LIconaRAMSiNascondeESiRimostra()
        Dim Finestra As frmDati = Avvia()
        Thread.Sleep(1200)
        ' The first click hides the icon and clears the shared setting. The second click brings
        ' the setting back.
        Esegui(Finestra, AddressOf Finestra.miVisualizzaIconaRAM.PerformClick)
        Assert.Null(Finestra.niRAM.Icon)
        Assert.False(Configurazione.VisualizzaIconaRAM)
        Esegui(Finestra, AddressOf Finestra.miVisualizzaIconaRAM.PerformClick)
        Assert.True(Configurazione.VisualizzaIconaRAM)
    End Sub

    <Fact>
    Public Sub IlLogCPUScriveUnaRigaSiFermaESiCancella()
        Dim Finestra As frmDati = Avvia()
        Dim Log As String = Path.Combine(Cartella, "CPU.log")
        ' The first click starts the log and the second stops it. After a further 1.3 s the line
        ' count must not have changed, which shows that logging really stopped.
        Esegui(Finestra, AddressOf Finestra.miLogCPU.PerformClick)
        Thread.Sleep(1600)
        Esegui(Finestra, AddressOf Finestra.miLogCPU.PerformClick)
        Dim Righe As String() = File.ReadAllLines(Log)
        ' Expects a word, a day/month/year date, a time, a tab, then the load with two decimals.
        Assert.Matches("^\w+ \d+/\d+/\d{4} .+" & vbTab & "\d+\.\d\d %$", Righe(0))
        Thread.Sleep(1300)
        Assert.Equal(Righe.Length, File.ReadAllLines(Log).Length)
        Esegui(Finestra, AddressOf Finestra.miEliminaLogCPU.PerformClick)
        Assert.False(File.Exists(Log))
    End Sub

    <Fact>
    Public Sub SempreInPrimoPianoRestaDopoUnRiavvio()
        Dim Finestra As frmDati = Avvia()
        Esegui(Finestra, AddressOf Finestra.miSempreInPrimoPiano.PerformClick)
        Assert.True(Finestra.TopMost)
        Esegui(Finestra, AddressOf Finestra.miChiudi.PerformClick)
        ' The thread must end before Avvia starts Main again in the same process, so the second
        ' start reads the settings saved at closing.
        Programma.Join(5000)
        Finestra = Avvia()
        Assert.True(Finestra.miSempreInPrimoPiano.Checked)
        Assert.True(Finestra.TopMost)
    End Sub

    <Fact>
    Public Sub AllaChiusuraLeScelteSonoSalvatePerLUtente()
        Dim Finestra As frmDati = Avvia()
        ' Each click flips an option away from the default left by the constructor's clean-up. A
        ' fresh clsConfigurazione then reads the file that Chiudi had saved.
        Esegui(Finestra, AddressOf Finestra.miVisualizzaIconaCPU.PerformClick)
        Esegui(Finestra, AddressOf Finestra.miLogRAM.PerformClick)
        Chiudi()
        Dim Letta As New clsConfigurazione
        Letta.LeggiConfigurazione()
        Assert.False(Letta.VisualizzaIconaCPU)
        Assert.True(Letta.LogRAM)
        ' The settings section is named after the current user.
        Assert.Contains("section name=""Generale." & Environment.UserName & """", File.ReadAllText(Path.Combine(Cartella, "Tests.exe.xml")))
    End Sub

    <Fact>
    Public Sub EscRiduceAIconaLaFinestra()
        Dim Finestra As frmDati = Avvia()
        Dim Tasto As New KeyEventArgs(Keys.Escape)
        ' OnKeyDown is protected, so reflection calls it on the window's thread, as a real Escape
        ' key would.
        Dim OnKeyDown As Reflection.MethodInfo = GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Esegui(Finestra, Sub() OnKeyDown.Invoke(Finestra, New Object() {Tasto}))
        Thread.Sleep(500)
        Assert.Equal(FormWindowState.Minimized, Finestra.WindowState)
    End Sub

    <Fact>
    Public Sub UnErroreSulThreadDellaFinestraFinisceNelLogEIlProgrammaVaAvanti()
        ' A folder where the CPU log should be makes the CPU timer's write fail.
        Directory.CreateDirectory(Path.Combine(Cartella, "CPU.log"))
        Dim Finestra As frmDati = Avvia()
        Esegui(Finestra, AddressOf Finestra.miLogCPU.PerformClick)
        Thread.Sleep(1600)
        ' The error lands in the program's log with the failing file's name, and the program's
        ' thread lives on.
        Assert.Contains("CPU.log", File.ReadAllText(Path.Combine(Cartella, "Tests.exe.log")))
        Assert.True(Programma.IsAlive)
        ' The window's loop still answers.
        Assert.True(Finestra.BeginInvoke(New MethodInvoker(AddressOf Finestra.miLogCPU.PerformClick)).AsyncWaitHandle.WaitOne(2000))
    End Sub

End Class
