' Runs a monitor window that samples total processor load and physical memory use on two timers.
' It shows the values in labels, can append them to text logs, and draws each one as a bar icon in
' the notification area. The load handler translates the captions, sums the installed memory and
' applies the saved settings before it starts the timers. The CPU icon is animated: each tick sets
' a target percentage and starts one background thread that steps the drawn value towards it, and
' starting either thread aborts the other. Menu handlers flip check marks and copy them into the
' shared configuration, which is saved when the window closes.
Imports SYVERIO.Logging
Imports SYVERIO.Applicazioni
Imports System.Drawing.Text
Imports System.Globalization

Public Class frmDati

    Public Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent()

    End Sub

    ''' <summary>
    ''' The CPU and RAM logs are text files kept next to the executable.
    ''' </summary>
    Private LogCPU As New LogTestuale(Application.StartupPath + "\CPU.log", 1024)
    Private LogRAM As New LogTestuale(Application.StartupPath + "\RAM.log", 1024)

    ''' <summary>
    ''' Icon side in pixels. The bar step in Incrementa, Decrementa and VisualizzaGrafico depends on
    ''' it, through DimensioneImmagine − 2.
    ''' </summary>
    Private Const DimensioneImmagine As Byte = 16

    '----------
    Public Sub LeggiTraduzione()
        ' The translation file is chosen by the native name of the current UI culture plus ".xml".
        ' Each key falls back to the control's current text, so a missing file or key leaves the
        ' designer captions in place. Key "12" is shared by every CPU submenu item and "13" by
        ' every RAM one.
        With New SetupXML(Application.ExecutablePath, CultureInfo.CurrentUICulture.NativeName & ".xml")
            Me.Text = .LeggiChiave(Me.Name, "1", Me.Text)

            lblDescrPercentualeCaricoCPU.Text = .LeggiChiave(Me.Name, "2", lblDescrPercentualeCaricoCPU.Text)
            lblDescrPercentualeRAMInUso.Text = .LeggiChiave(Me.Name, "3", lblDescrPercentualeRAMInUso.Text)
            lblDescrRAMTotale.Text = .LeggiChiave(Me.Name, "4", lblDescrRAMTotale.Text)
            lblDescrRAMInUso.Text = .LeggiChiave(Me.Name, "5", lblDescrRAMInUso.Text)
            lblDescrRAMLibera.Text = .LeggiChiave(Me.Name, "6", lblDescrRAMLibera.Text)

            miOpzioni.Text = .LeggiChiave(Me.Name, "7", miOpzioni.Text)
            miVisualizzaIcona.Text = .LeggiChiave(Me.Name, "8", miVisualizzaIcona.Text)
            miVisualizzaIconaCPU.Text = .LeggiChiave(Me.Name, "12", miVisualizzaIconaCPU.Text)
            miVisualizzaIconaRAM.Text = .LeggiChiave(Me.Name, "13", miVisualizzaIconaRAM.Text)
            miLog.Text = .LeggiChiave(Me.Name, "9", miLog.Text)
            miLogCPU.Text = .LeggiChiave(Me.Name, "12", miLogCPU.Text)
            miLogRAM.Text = .LeggiChiave(Me.Name, "13", miLogRAM.Text)
            miVisualizzaLog.Text = .LeggiChiave(Me.Name, "14", miVisualizzaLog.Text)
            miVisualizzaLogCPU.Text = .LeggiChiave(Me.Name, "12", miVisualizzaLogCPU.Text)
            miVisualizzaLogRAM.Text = .LeggiChiave(Me.Name, "13", miVisualizzaLogRAM.Text)
            miEliminaLog.Text = .LeggiChiave(Me.Name, "15", miEliminaLog.Text)
            miEliminaLogCPU.Text = .LeggiChiave(Me.Name, "12", miEliminaLogCPU.Text)
            miEliminaLogRAM.Text = .LeggiChiave(Me.Name, "13", miEliminaLogRAM.Text)

            miSempreInPrimoPiano.Text = .LeggiChiave(Me.Name, "10", miSempreInPrimoPiano.Text)
            ' The version label is built from the product version and is never translated.
            lblVersione.Text = "Ver " & Application.ProductVersion

            miChiudi.Text = .LeggiChiave(Me.Name, "11", miChiudi.Text)
        End With
    End Sub
    '----------

    Private Declare Function DestroyIcon Lib "user32" Alias "DestroyIcon" (ByVal hIcon As IntPtr) As Integer

    ''' <summary>
    ''' The two animation threads are never meant to run together. Each one aborts the other when it
    ''' starts, and frmDati_Closing aborts both.
    ''' </summary>
    Private tDecrementa As Threading.Thread

    Private tIncrementa As Threading.Thread

    ''' <summary>
    ''' The drawn value is changed only by the animation threads. The target is set on every tmrCPU
    ''' tick, and a running thread picks up a new target at its next loop check.
    ''' </summary>
    Private PercentualeCPUVisualizzataAttuale, _
            PercentualeCPUVisualizzataDaRaggiungere As Single

    ''' <summary>
    ''' Total physical memory in bytes, summed once in frmDati_Load. tmrRAM_Tick divides by it.
    ''' </summary>
    Private RAMTotale As Long

    Private Enum DatoDaVisualizzare
        CPU
        RAM
    End Enum

    ''' <summary>
    ''' Steps the drawn CPU value down by one bar every 40 ms. This is four times slower than
    ''' Incrementa, so a falling load fades more slowly than a rising one.
    ''' </summary>
    Private Sub Decrementa()
        If Not tIncrementa Is Nothing Then
            If tIncrementa.IsAlive Then
                tIncrementa.Abort()
            End If
        End If

        Do While PercentualeCPUVisualizzataAttuale > PercentualeCPUVisualizzataDaRaggiungere

            ' One step is 100 / 14, about 7.14 %, which is exactly one pixel row of the 14-row bar
            ' area.
            PercentualeCPUVisualizzataAttuale -= CSng(100 / (DimensioneImmagine - 2))

            'Imposta il punto di arresto del decremento
            PercentualeCPUVisualizzataAttuale = Math.Max(PercentualeCPUVisualizzataAttuale, 0)

            VisualizzaGrafico(PercentualeCPUVisualizzataAttuale, DatoDaVisualizzare.CPU)

            Threading.Thread.Sleep(40)
        Loop

        ' Once the target is reached, the thread ends by aborting itself.
        tDecrementa.Abort()
    End Sub

    Private Sub Incrementa()
        If Not tDecrementa Is Nothing Then
            If tDecrementa.IsAlive Then
                tDecrementa.Abort()
            End If
        End If

        ' The loop may overshoot the target. From 0 with a target of 30, it draws 7.14, 14.29,
        ' 21.43, 28.57 and then 35.71, and stops there, shown as 5 bars.
        Do While PercentualeCPUVisualizzataAttuale < PercentualeCPUVisualizzataDaRaggiungere

            PercentualeCPUVisualizzataAttuale += CSng(100 / (DimensioneImmagine - 2))

            'Imposta il punto di arresto dell'incremento
            PercentualeCPUVisualizzataAttuale = Math.Min(PercentualeCPUVisualizzataAttuale, 100)

            VisualizzaGrafico(PercentualeCPUVisualizzataAttuale, DatoDaVisualizzare.CPU)

            Threading.Thread.Sleep(10)
        Loop

        tIncrementa.Abort()
    End Sub

    ''' <summary>
    ''' The order matters: captions are translated first, and RAMTotale must be known before tmrRAM
    ''' starts dividing by it.
    ''' </summary>
    Private Sub frmDati_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Traduzione del software (da fare prima dell'inizializzazione degli oggetti)
        LeggiTraduzione()

        'Recupera la dimensione della RAM
        Dim _Moc As Management.ManagementObject
        ' Each Win32_PhysicalMemory instance is one installed module, and its Capacity is in
        ' bytes. With no instances, RAMTotale stays 0.
        Dim _Mos As New Management.ManagementObjectSearcher(New Management.ObjectQuery("select * from Win32_PhysicalMemory"))
        For Each _Moc In _Mos.Get
            RAMTotale += Convert.ToInt64(_Moc("Capacity"))
        Next

        'Inizializzazione elementi
        With Configurazione
            miVisualizzaIconaCPU.Checked = .VisualizzaIconaCPU
            miVisualizzaIconaRAM.Checked = .VisualizzaIconaRAM
            miSempreInPrimoPiano.Checked = .SempreInPrimoPiano
            Me.TopMost = .SempreInPrimoPiano

            miLogCPU.Checked = .LogCPU
            miLogRAM.Checked = .LogRAM

            ' The CPU icon is first drawn here, on the window's thread: under Mono a tray icon's
            ' window belongs to the thread that first gives it an icon, and the animation threads end.
            If .VisualizzaIconaCPU Then VisualizzaGrafico(PercentualeCPUVisualizzataAttuale, DatoDaVisualizzare.CPU)
        End With

        tmrCPU.Enabled = True
        tmrRAM.Enabled = True

        _Mos.Dispose()
        ' With no memory modules reported the loop never ran and there is no last one to dispose.
        If _Moc IsNot Nothing Then _Moc.Dispose()
    End Sub

    ''' <summary>
    ''' A new counter is created and disposed on every tick. The previous raw sample is kept in a
    ''' Static variable, so consecutive ticks still form a valid interval.
    ''' </summary>
    Private Sub tmrCPU_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrCPU.Tick
        Static LastLog As Date
        Static LastSampleCPU As CounterSample

        With New PerformanceCounter("Processor", "% Processor Time", "_Total")
            Dim CurrentSample As CounterSample = .NextSample
            ' The percentage comes from the difference between this sample and the one kept from
            ' the previous tick.
            Dim Percentuale As Single = CounterSample.Calculate(LastSampleCPU, CurrentSample)
            LastSampleCPU = CurrentSample

            If Configurazione.VisualizzaIconaCPU Then
                PercentualeCPUVisualizzataDaRaggiungere = Percentuale

                ' A thread is started only if no thread is already running in the same direction.
                ' If the values are equal, nothing starts.
                If PercentualeCPUVisualizzataAttuale < PercentualeCPUVisualizzataDaRaggiungere Then
                    If tIncrementa Is Nothing OrElse Not tIncrementa.IsAlive Then
                        'Incrementa il numero delle barre colorate visualizzate
                        tIncrementa = New Threading.Thread(AddressOf Incrementa)
                        tIncrementa.Priority = Threading.ThreadPriority.AboveNormal
                        tIncrementa.Start()
                    End If
                ElseIf PercentualeCPUVisualizzataAttuale > PercentualeCPUVisualizzataDaRaggiungere Then
                    If tDecrementa Is Nothing OrElse Not tDecrementa.IsAlive Then
                        'Decrementa il numero delle barre colorate visualizzate
                        tDecrementa = New Threading.Thread(AddressOf Decrementa)
                        tDecrementa.Priority = Threading.ThreadPriority.AboveNormal
                        tDecrementa.Start()
                    End If
                End If

                niCPU.Text = "Carico CPU: " & Percentuale.ToString("0") & "%"
            End If

            Dim n As Date = Now
            ' The CPU label and the CPU log are refreshed at most once per tmrRAM interval, even
            ' when tmrCPU ticks more often.
            If n.Subtract(LastLog).TotalMilliseconds > tmrRAM.Interval Then
                If Configurazione.LogCPU Then
                    LogCPU.Scrivi(Percentuale.ToString("0.00") & " %")
                End If

                lblPercentualeCaricoCPU.Text = Percentuale.ToString("0.00") & " %"

                LastLog = n
            End If

            .Dispose()
        End With
    End Sub

    ''' <summary>
    ''' The RAM icon is redrawn only when the percentage changes. The labels and the log are updated
    ''' on every tick.
    ''' </summary>
    Private Sub tmrRAM_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRAM.Tick
        Static LastPercRAM As Single

        With New PerformanceCounter("Memory", "Available Bytes")
            ' Used memory is the complement of available bytes. For example, 2 GiB available out
            ' of 8 GiB total gives 100 − 25 = 75 %.
            Dim Percentuale As Single = 100 - (.RawValue / RAMTotale * 100)

            If Configurazione.VisualizzaIconaRAM AndAlso Percentuale <> LastPercRAM Then
                VisualizzaGrafico(Percentuale, DatoDaVisualizzare.RAM)
                niRAM.Text = "RAM in uso: " & Percentuale.ToString("0") & "%"

                LastPercRAM = Percentuale
            End If

            If Configurazione.LogRAM Then
                LogRAM.Scrivi(Percentuale.ToString("0.00") & " %")
            End If

            lblPercentualeRAMInUso.Text = Percentuale.ToString("0.00") & " %"
            ' Bytes are divided twice by 1024 to give MB. For example, 8589934592 bytes is shown
            ' as 8,192.00 MB.
            lblRAMTotale.Text = (RAMTotale / 1024 / 1024).ToString("#,##0.00") & " MB"
            lblRAMInUso.Text = ((RAMTotale - .RawValue) / 1024 / 1024).ToString("#,##0.00") & " MB"
            lblRAMLibera.Text = (.RawValue / 1024 / 1024).ToString("#,##0.00") & " MB"

            .Dispose()
        End With
    End Sub

    ''' <summary>
    ''' The timers are stopped before the threads are aborted, so a late tick cannot start a new
    ''' animation thread. Then the configuration is written.
    ''' </summary>
    Private Sub frmDati_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        tmrCPU.Enabled = False
        tmrRAM.Enabled = False

        If Not tIncrementa Is Nothing Then
            If tIncrementa.IsAlive Then
                tIncrementa.Abort()
            End If
        End If

        If Not tDecrementa Is Nothing Then
            If tDecrementa.IsAlive Then
                tDecrementa.Abort()
            End If
        End If

        Configurazione.ScriviConfigurazione()
    End Sub

    ''' <summary>
    ''' Draws a 16×16 bar icon from a percentage and assigns it to the tray icon chosen by
    ''' TipoVisualizzazione. It is called from the window thread and from the animation threads.
    ''' </summary>
    Private Sub VisualizzaGrafico(ByVal Percentuale As Single, _
                                  ByVal TipoVisualizzazione As DatoDaVisualizzare)
        Dim IconaBordo As Pen = Pens.Black
        Dim IconaColoreIniziale As Color = Color.FromArgb(255, 255, 0, 0)
        Dim IconaColoreFinale As Color = Color.FromArgb(255, 0, 255, 0)
        Dim IconaColoreDisIntegro As Color = Color.White
        Dim IconaFont As New Font("Tahoma", 6, FontStyle.Bold)
        Dim IconaBrush As Brush = Brushes.Black
        Dim Img As New Drawing.Bitmap(DimensioneImmagine, DimensioneImmagine)
        Dim g As Drawing.Graphics = Drawing.Graphics.FromImage(Img)
        ' A 1-pixel black border leaves a 14×14 inner area for the bars.
        g.DrawRectangle(IconaBordo, New Rectangle(0, 0, 15, 15))

        Dim AreaBarre As New Rectangle(1, 1, 14, 14)
        ' The gradient runs vertically from red at the top to green at the bottom.
        Dim Sfumatura As New Drawing2D.LinearGradientBrush(AreaBarre, _
                                                            IconaColoreIniziale, IconaColoreFinale, _
                                                            Drawing2D.LinearGradientMode.Vertical)
        g.FillRectangle(Sfumatura, AreaBarre)

        'Determina il numero di barre
        Dim NumeroBarre As Byte = Percentuale / (100 / (DimensioneImmagine - 2))

        'Riquadri non carichi
        Dim PennelloDisIntegro As New SolidBrush(IconaColoreDisIntegro)
        ' White covers the top rows that are not loaded. At 50 %, 50 / 7.14 gives 7 bars, so the
        ' top 7 rows turn white and the bottom 7 keep the gradient. At 100 %, all 14 rows stay
        ' colored.
        g.FillRectangle(PennelloDisIntegro, _
                        New Rectangle(1, 1, 14, 14 - NumeroBarre))

        Dim Lettera As Char
        Select Case TipoVisualizzazione
            Case DatoDaVisualizzare.CPU
                Lettera = "C"c
            Case DatoDaVisualizzare.RAM
                Lettera = "R"c
        End Select
        g.TextRenderingHint = TextRenderingHint.ClearTypeGridFit
        ' The letter sits at the bottom-left, one font height above the bottom edge.
        g.DrawString(Lettera, IconaFont, IconaBrush, 1, Img.Height - IconaFont.GetHeight)
        ' The bitmap becomes an icon handle, which is wrapped in an Icon for the tray. The handle
        ' is then released with DestroyIcon, and the drawing objects are disposed.
        Dim IconHandle As IntPtr = Img.GetHicon()
        Select Case TipoVisualizzazione
            Case DatoDaVisualizzare.CPU
                niCPU.Icon = Drawing.Icon.FromHandle(IconHandle)
            Case DatoDaVisualizzare.RAM
                niRAM.Icon = Drawing.Icon.FromHandle(IconHandle)
        End Select
        DestroyIcon(IconHandle)

        IconaFont.Dispose()
        Sfumatura.Dispose()
        PennelloDisIntegro.Dispose()
        Img.Dispose()
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Handles double-clicks on both tray icons. It toggles the window between minimized and
    ''' normal.
    ''' </summary>
    Private Sub niCPU_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles niCPU.DoubleClick, niRAM.DoubleClick
        If Me.WindowState = FormWindowState.Minimized Then
            Me.WindowState = FormWindowState.Normal
        Else
            Me.WindowState = FormWindowState.Minimized
        End If
    End Sub

    Private Sub frmDati_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.WindowState = FormWindowState.Minimized
        End If
    End Sub

    Private Sub miVisualizzaIconaCPU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miVisualizzaIconaCPU.Click
        miVisualizzaIconaCPU.Checked = Not miVisualizzaIconaCPU.Checked

        If miVisualizzaIconaCPU.Checked Then
            ' Drawn at once, on the window's thread, as in frmDati_Load.
            VisualizzaGrafico(PercentualeCPUVisualizzataAttuale, DatoDaVisualizzare.CPU)
            Configurazione.VisualizzaIconaCPU = True
        Else
            niCPU.Icon = Nothing
            Configurazione.VisualizzaIconaCPU = False
        End If
    End Sub

    ''' <summary>
    ''' Unlike the CPU item, turning this on does not draw at once. tmrRAM_Tick draws the icon when
    ''' the percentage next differs from the last value it drew.
    ''' </summary>
    Private Sub miVisualizzaIconaRAM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miVisualizzaIconaRAM.Click
        miVisualizzaIconaRAM.Checked = Not miVisualizzaIconaRAM.Checked

        If miVisualizzaIconaRAM.Checked Then
            Configurazione.VisualizzaIconaRAM = True
        Else
            niRAM.Icon = Nothing
            Configurazione.VisualizzaIconaRAM = False
        End If
    End Sub

    Private Sub miSempreInPrimoPiano_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSempreInPrimoPiano.Click
        miSempreInPrimoPiano.Checked = Not miSempreInPrimoPiano.Checked

        If miSempreInPrimoPiano.Checked Then
            Me.TopMost = True
            Configurazione.SempreInPrimoPiano = True
        Else
            Me.TopMost = False
            Configurazione.SempreInPrimoPiano = False
        End If
    End Sub

    ''' <summary>
    ''' Logging starts or stops on the next timer tick that reads the configuration flag.
    ''' </summary>
    Private Sub miLogCPU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miLogCPU.Click
        miLogCPU.Checked = Not miLogCPU.Checked

        Configurazione.LogCPU = miLogCPU.Checked
    End Sub

    Private Sub miLogRAM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miLogRAM.Click
        miLogRAM.Checked = Not miLogRAM.Checked

        Configurazione.LogRAM = miLogRAM.Checked
    End Sub

    Private Sub miChiudi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miChiudi.Click
        Me.Close()
    End Sub

    Private Sub miVisualizzaLogCPU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miVisualizzaLogCPU.Click
        LogCPU.Visualizza()
    End Sub

    Private Sub miVisualizzaLogRAM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miVisualizzaLogRAM.Click
        LogRAM.Visualizza()
    End Sub

    Private Sub miEliminaLogCPU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miEliminaLogCPU.Click
        LogCPU.Cancella()
    End Sub

    Private Sub miEliminaLogRAM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miEliminaLogRAM.Click
        LogRAM.Cancella()
    End Sub
End Class
