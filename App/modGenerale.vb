Option Explicit On

Imports System.Threading
Imports System.Globalization
Imports SYVERIO.Logging

Friend Module modGenerale

    ' Configurazione dell'applicazione.
    Public Configurazione As New clsConfigurazione

    <STAThread()> _
    Public Sub Main()
        Dim App As frmDati
        Dim Thread As System.Threading.Thread

        ' Installa la gestione degli errori per i thread.
        AddHandler Application.ThreadException, AddressOf Application_ThreadException

        ' Prova a settare la UI a quella locale, altrimenti default english.
        Thread = System.Threading.Thread.CurrentThread
        ' Uses the neutral language only, so it-IT becomes "it" and one translation serves every
        ' region.
        Thread.CurrentUICulture = New System.Globalization.CultureInfo(Thread.CurrentCulture.TwoLetterISOLanguageName)
        Thread = Nothing

        ' Carica la configurazione.
        Configurazione.LeggiConfigurazione()

        ' Avvia l'applicazione.
        App = New frmDati
        ' ThreadException only covers the message loop started here. Once handled, the program
        ' keeps running after logging.
        ' Mono's timers raise their errors out of the message loop instead of to ThreadException, so
        ' they are handed to it here and the loop goes on.
        Do
            Try
                Application.Run(App)
                Exit Do
            Catch ex As Exception
                Application.OnThreadException(ex)
            End Try
        Loop
    End Sub

    ' Gestore delle eccezioni non gestite nei thread.
    Public Sub Application_ThreadException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        ' The log sits beside the program, named like Monitor.exe.log.
        Dim FileLog As SYVERIO.Logging.LogTestuale

        ' Crea/apre il file di log, e scrive l'eccezione.
        FileLog = New SYVERIO.Logging.LogTestuale(Application.ExecutablePath & ".log", 100)
        FileLog.Scrivi(e.Exception.ToString())
    End Sub

End Module
