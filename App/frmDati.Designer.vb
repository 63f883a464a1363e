Partial Class frmDati
    Inherits System.Windows.Forms.Form

    'La procedura Dispose esegue la pulitura dell'elenco dei componenti.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesta da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents miEliminaLogRAM As System.Windows.Forms.MenuItem
    Friend WithEvents miEliminaLogCPU As System.Windows.Forms.MenuItem
    Friend WithEvents miEliminaLog As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents miVisualizzaLogRAM As System.Windows.Forms.MenuItem
    Friend WithEvents miVisualizzaLogCPU As System.Windows.Forms.MenuItem
    Friend WithEvents miVisualizzaLog As System.Windows.Forms.MenuItem
    Friend WithEvents niCPU As System.Windows.Forms.NotifyIcon
    Friend WithEvents tmrCPU As System.Windows.Forms.Timer
    Friend WithEvents miVisualizzaIconaRAM As System.Windows.Forms.MenuItem
    Friend WithEvents tmrRAM As System.Windows.Forms.Timer
    Friend WithEvents lblVersione As System.Windows.Forms.Label
    Friend WithEvents mmPrincipale As System.Windows.Forms.MainMenu
    Friend WithEvents miOpzioni As System.Windows.Forms.MenuItem
    Friend WithEvents miVisualizzaIconaCPU As System.Windows.Forms.MenuItem
    Friend WithEvents miSempreInPrimoPiano As System.Windows.Forms.MenuItem
    Friend WithEvents miLog As System.Windows.Forms.MenuItem
    Friend WithEvents miLogCPU As System.Windows.Forms.MenuItem
    Friend WithEvents miVisualizzaIcona As System.Windows.Forms.MenuItem
    Friend WithEvents miLogRAM As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents lblDescrPercentualeCaricoCPU As System.Windows.Forms.Label
    Friend WithEvents niRAM As System.Windows.Forms.NotifyIcon
    Friend WithEvents miChiudi As System.Windows.Forms.MenuItem
    Friend WithEvents lblPercentualeRAMInUso As System.Windows.Forms.Label
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblRAMLibera As System.Windows.Forms.Label
    Friend WithEvents lblDescrPercentualeRAMInUso As System.Windows.Forms.Label
    Friend WithEvents lblDescrRAMLibera As System.Windows.Forms.Label
    Friend WithEvents lblRAMInUso As System.Windows.Forms.Label
    Friend WithEvents lblDescrRAMInUso As System.Windows.Forms.Label
    Friend WithEvents lblPercentualeCaricoCPU As System.Windows.Forms.Label
    Friend WithEvents lblRAMTotale As System.Windows.Forms.Label
    Friend WithEvents lblDescrRAMTotale As System.Windows.Forms.Label
    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDati))
        Me.tmrCPU = New System.Windows.Forms.Timer(Me.components)
        Me.niCPU = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.niRAM = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.tmrRAM = New System.Windows.Forms.Timer(Me.components)
        Me.lblVersione = New System.Windows.Forms.Label
        Me.mmPrincipale = New System.Windows.Forms.MainMenu
        Me.miOpzioni = New System.Windows.Forms.MenuItem
        Me.miVisualizzaIcona = New System.Windows.Forms.MenuItem
        Me.miVisualizzaIconaCPU = New System.Windows.Forms.MenuItem
        Me.miVisualizzaIconaRAM = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.miLog = New System.Windows.Forms.MenuItem
        Me.miLogCPU = New System.Windows.Forms.MenuItem
        Me.miLogRAM = New System.Windows.Forms.MenuItem
        Me.miVisualizzaLog = New System.Windows.Forms.MenuItem
        Me.miVisualizzaLogCPU = New System.Windows.Forms.MenuItem
        Me.miVisualizzaLogRAM = New System.Windows.Forms.MenuItem
        Me.miEliminaLog = New System.Windows.Forms.MenuItem
        Me.miEliminaLogCPU = New System.Windows.Forms.MenuItem
        Me.miEliminaLogRAM = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.miSempreInPrimoPiano = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.miChiudi = New System.Windows.Forms.MenuItem
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblRAMLibera = New System.Windows.Forms.Label
        Me.lblDescrRAMLibera = New System.Windows.Forms.Label
        Me.lblRAMInUso = New System.Windows.Forms.Label
        Me.lblDescrRAMInUso = New System.Windows.Forms.Label
        Me.lblRAMTotale = New System.Windows.Forms.Label
        Me.lblDescrRAMTotale = New System.Windows.Forms.Label
        Me.lblPercentualeRAMInUso = New System.Windows.Forms.Label
        Me.lblPercentualeCaricoCPU = New System.Windows.Forms.Label
        Me.lblDescrPercentualeRAMInUso = New System.Windows.Forms.Label
        Me.lblDescrPercentualeCaricoCPU = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tmrCPU
        '
        Me.tmrCPU.Interval = 250
        '
        'niCPU
        '
        Me.niCPU.Text = ""
        Me.niCPU.Visible = True
        '
        'niRAM
        '
        Me.niRAM.Text = ""
        Me.niRAM.Visible = True
        '
        'tmrRAM
        '
        Me.tmrRAM.Interval = 1000
        '
        'lblVersione
        '
        Me.lblVersione.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersione.Location = New System.Drawing.Point(0, 120)
        Me.lblVersione.Name = "lblVersione"
        Me.lblVersione.Size = New System.Drawing.Size(176, 16)
        Me.lblVersione.TabIndex = 12
        Me.lblVersione.Text = "Versione X.XXXX.XXXX"
        '
        'mmPrincipale
        '
        Me.mmPrincipale.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miOpzioni})
        '
        'miOpzioni
        '
        Me.miOpzioni.Index = 0
        Me.miOpzioni.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miVisualizzaIcona, Me.MenuItem1, Me.miLog, Me.miVisualizzaLog, Me.miEliminaLog, Me.MenuItem3, Me.miSempreInPrimoPiano, Me.MenuItem2, Me.miChiudi})
        Me.miOpzioni.Text = "&Opzioni"
        '
        'miVisualizzaIcona
        '
        Me.miVisualizzaIcona.Index = 0
        Me.miVisualizzaIcona.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miVisualizzaIconaCPU, Me.miVisualizzaIconaRAM})
        Me.miVisualizzaIcona.Text = "&Visualizza icona"
        '
        'miVisualizzaIconaCPU
        '
        Me.miVisualizzaIconaCPU.Index = 0
        Me.miVisualizzaIconaCPU.Text = "&CPU"
        '
        'miVisualizzaIconaRAM
        '
        Me.miVisualizzaIconaRAM.Index = 1
        Me.miVisualizzaIconaRAM.Text = "&RAM"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 1
        Me.MenuItem1.Text = "-"
        '
        'miLog
        '
        Me.miLog.Index = 2
        Me.miLog.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miLogCPU, Me.miLogRAM})
        Me.miLog.Text = "&Log"
        '
        'miLogCPU
        '
        Me.miLogCPU.Index = 0
        Me.miLogCPU.Text = "&CPU"
        '
        'miLogRAM
        '
        Me.miLogRAM.Index = 1
        Me.miLogRAM.Text = "&RAM"
        '
        'miVisualizzaLog
        '
        Me.miVisualizzaLog.Index = 3
        Me.miVisualizzaLog.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miVisualizzaLogCPU, Me.miVisualizzaLogRAM})
        Me.miVisualizzaLog.Text = "V&isualizza log"
        '
        'miVisualizzaLogCPU
        '
        Me.miVisualizzaLogCPU.Index = 0
        Me.miVisualizzaLogCPU.Text = "&CPU"
        '
        'miVisualizzaLogRAM
        '
        Me.miVisualizzaLogRAM.Index = 1
        Me.miVisualizzaLogRAM.Text = "&RAM"
        '
        'miEliminaLog
        '
        Me.miEliminaLog.Index = 4
        Me.miEliminaLog.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miEliminaLogCPU, Me.miEliminaLogRAM})
        Me.miEliminaLog.Text = "&Elimina log"
        '
        'miEliminaLogCPU
        '
        Me.miEliminaLogCPU.Index = 0
        Me.miEliminaLogCPU.Text = "&CPU"
        '
        'miEliminaLogRAM
        '
        Me.miEliminaLogRAM.Index = 1
        Me.miEliminaLogRAM.Text = "&RAM"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 5
        Me.MenuItem3.Text = "-"
        '
        'miSempreInPrimoPiano
        '
        Me.miSempreInPrimoPiano.Index = 6
        Me.miSempreInPrimoPiano.Text = "&Sempre in primo piano"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 7
        Me.MenuItem2.Text = "-"
        '
        'miChiudi
        '
        Me.miChiudi.Index = 8
        Me.miChiudi.Text = "&Chiudi"
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblRAMLibera, Me.lblDescrRAMLibera, Me.lblRAMInUso, Me.lblDescrRAMInUso, Me.lblRAMTotale, Me.lblDescrRAMTotale, Me.lblPercentualeRAMInUso, Me.lblPercentualeCaricoCPU, Me.lblDescrPercentualeRAMInUso, Me.lblDescrPercentualeCaricoCPU})
        Me.Panel1.Location = New System.Drawing.Point(8, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(192, 104)
        Me.Panel1.TabIndex = 13
        '
        'lblRAMLibera
        '
        Me.lblRAMLibera.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRAMLibera.Location = New System.Drawing.Point(96, 80)
        Me.lblRAMLibera.Name = "lblRAMLibera"
        Me.lblRAMLibera.Size = New System.Drawing.Size(80, 16)
        Me.lblRAMLibera.TabIndex = 19
        Me.lblRAMLibera.Text = "0.00 MB"
        Me.lblRAMLibera.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDescrRAMLibera
        '
        Me.lblDescrRAMLibera.Location = New System.Drawing.Point(24, 80)
        Me.lblDescrRAMLibera.Name = "lblDescrRAMLibera"
        Me.lblDescrRAMLibera.Size = New System.Drawing.Size(72, 16)
        Me.lblDescrRAMLibera.TabIndex = 18
        Me.lblDescrRAMLibera.Text = "Libera:"
        '
        'lblRAMInUso
        '
        Me.lblRAMInUso.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRAMInUso.Location = New System.Drawing.Point(96, 64)
        Me.lblRAMInUso.Name = "lblRAMInUso"
        Me.lblRAMInUso.Size = New System.Drawing.Size(80, 16)
        Me.lblRAMInUso.TabIndex = 17
        Me.lblRAMInUso.Text = "0.00 MB"
        Me.lblRAMInUso.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDescrRAMInUso
        '
        Me.lblDescrRAMInUso.Location = New System.Drawing.Point(24, 64)
        Me.lblDescrRAMInUso.Name = "lblDescrRAMInUso"
        Me.lblDescrRAMInUso.Size = New System.Drawing.Size(72, 16)
        Me.lblDescrRAMInUso.TabIndex = 16
        Me.lblDescrRAMInUso.Text = "Utilizzata:"
        '
        'lblRAMTotale
        '
        Me.lblRAMTotale.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRAMTotale.Location = New System.Drawing.Point(96, 48)
        Me.lblRAMTotale.Name = "lblRAMTotale"
        Me.lblRAMTotale.Size = New System.Drawing.Size(80, 16)
        Me.lblRAMTotale.TabIndex = 15
        Me.lblRAMTotale.Text = "0.00 MB"
        Me.lblRAMTotale.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDescrRAMTotale
        '
        Me.lblDescrRAMTotale.Location = New System.Drawing.Point(24, 48)
        Me.lblDescrRAMTotale.Name = "lblDescrRAMTotale"
        Me.lblDescrRAMTotale.Size = New System.Drawing.Size(72, 16)
        Me.lblDescrRAMTotale.TabIndex = 14
        Me.lblDescrRAMTotale.Text = "Totale:"
        '
        'lblPercentualeRAMInUso
        '
        Me.lblPercentualeRAMInUso.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPercentualeRAMInUso.Location = New System.Drawing.Point(88, 32)
        Me.lblPercentualeRAMInUso.Name = "lblPercentualeRAMInUso"
        Me.lblPercentualeRAMInUso.Size = New System.Drawing.Size(56, 16)
        Me.lblPercentualeRAMInUso.TabIndex = 13
        Me.lblPercentualeRAMInUso.Text = "0,00 %"
        Me.lblPercentualeRAMInUso.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblPercentualeCaricoCPU
        '
        Me.lblPercentualeCaricoCPU.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPercentualeCaricoCPU.Location = New System.Drawing.Point(88, 8)
        Me.lblPercentualeCaricoCPU.Name = "lblPercentualeCaricoCPU"
        Me.lblPercentualeCaricoCPU.Size = New System.Drawing.Size(56, 16)
        Me.lblPercentualeCaricoCPU.TabIndex = 11
        Me.lblPercentualeCaricoCPU.Text = "0,00 %"
        Me.lblPercentualeCaricoCPU.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDescrPercentualeRAMInUso
        '
        Me.lblDescrPercentualeRAMInUso.Location = New System.Drawing.Point(16, 32)
        Me.lblDescrPercentualeRAMInUso.Name = "lblDescrPercentualeRAMInUso"
        Me.lblDescrPercentualeRAMInUso.Size = New System.Drawing.Size(72, 16)
        Me.lblDescrPercentualeRAMInUso.TabIndex = 12
        Me.lblDescrPercentualeRAMInUso.Text = "RAM in uso:"
        '
        'lblDescrPercentualeCaricoCPU
        '
        Me.lblDescrPercentualeCaricoCPU.Location = New System.Drawing.Point(16, 8)
        Me.lblDescrPercentualeCaricoCPU.Name = "lblDescrPercentualeCaricoCPU"
        Me.lblDescrPercentualeCaricoCPU.Size = New System.Drawing.Size(72, 16)
        Me.lblDescrPercentualeCaricoCPU.TabIndex = 10
        Me.lblDescrPercentualeCaricoCPU.Text = "Carico CPU:"
        '
        'frmDati
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(210, 131)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel1, Me.lblVersione})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Menu = Me.mmPrincipale
        Me.Name = "frmDati"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Monitor CPU-RAM"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
