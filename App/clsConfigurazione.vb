' Keeps five on/off user preferences in memory and moves them to and from a setup file handled by
' SetupXML, which is opened anew from the executable path on each load or save. Values live in a
' section named "Generale." plus the current Windows user name, so each account on the machine
' keeps its own settings in the same file. The properties only change the fields: nothing is
' stored until ScriviConfigurazione runs, and the fields hold False until LeggiConfigurazione
' runs.
Option Explicit On

Imports SYVERIO.Applicazioni

Public Class clsConfigurazione

    ' Valori di default.
    Private Const DefaultVisualizzaIconaCPU As Boolean = True
    ''' <summary>
    ''' These defaults reach the fields only through LeggiConfigurazione; before it is called, both
    ''' icon flags read False, not True.
    ''' </summary>
    Private Const DefaultVisualizzaIconaRAM As Boolean = True
    Private Const DefaultSempreInPrimoPiano As Boolean = False
    Private Const DefaultLogCPU As Boolean = False
    Private Const DefaultLogRAM As Boolean = False

    ' Sezione e chiavi usate nel file di setup.
    Private Const SezioneGenerale As String = "Generale"
    Private Const ChiaveVisualizzaIconaCPU As String = "VisualizzaIconaCPU"
    Private Const ChiaveVisualizzaIconaRAM As String = "VisualizzaIconaRAM"
    Private Const ChiaveSempreInPrimoPiano As String = "SempreInPrimoPiano"
    Private Const ChiaveLogCPU As String = "LogCPU"
    Private Const ChiaveLogRAM As String = "LogRAM"

    ' Configurazione dell'utente corrente.
    Private m_VisualizzaIconaCPU As Boolean
    Private m_VisualizzaIconaRAM As Boolean
    Private m_SempreInPrimoPiano As Boolean
    Private m_LogCPU As Boolean
    Private m_LogRAM As Boolean

    Public Property VisualizzaIconaCPU() As Boolean
        Get
            Return m_VisualizzaIconaCPU
        End Get
        Set(ByVal value As Boolean)
            m_VisualizzaIconaCPU = value
        End Set
    End Property

    Public Property VisualizzaIconaRAM() As Boolean
        Get
            Return m_VisualizzaIconaRAM
        End Get
        Set(ByVal value As Boolean)
            m_VisualizzaIconaRAM = value
        End Set
    End Property

    Public Property SempreInPrimoPiano() As Boolean
        Get
            Return m_SempreInPrimoPiano
        End Get
        Set(ByVal value As Boolean)
            m_SempreInPrimoPiano = value
        End Set
    End Property

    Public Property LogCPU() As Boolean
        Get
            Return m_LogCPU
        End Get
        Set(ByVal value As Boolean)
            m_LogCPU = value
        End Set
    End Property

    Public Property LogRAM() As Boolean
        Get
            Return m_LogRAM
        End Get
        Set(ByVal value As Boolean)
            m_LogRAM = value
        End Set
    End Property

    Public Sub LeggiConfigurazione()
        Dim File As SYVERIO.Applicazioni.SetupXML

        ' The section name is rebuilt on each call from Environment.UserName; for a user named
        ' admin every key goes under "Generale.admin", so a different account reads a different
        ' set of values.
        File = New SYVERIO.Applicazioni.SetupXML(Application.ExecutablePath)
        ' Each key is read with its own default constant, and CBool turns the stored value back
        ' into a Boolean, so a value written as -1 reads as True and 0 reads as False.
        m_VisualizzaIconaCPU = CBool(File.LeggiChiave(SezioneGenerale & "." & Environment.UserName, ChiaveVisualizzaIconaCPU, DefaultVisualizzaIconaCPU))
        m_VisualizzaIconaRAM = CBool(File.LeggiChiave(SezioneGenerale & "." & Environment.UserName, ChiaveVisualizzaIconaRAM, DefaultVisualizzaIconaRAM))
        m_SempreInPrimoPiano = CBool(File.LeggiChiave(SezioneGenerale & "." & Environment.UserName, ChiaveSempreInPrimoPiano, DefaultSempreInPrimoPiano))
        m_LogCPU = CBool(File.LeggiChiave(SezioneGenerale & "." & Environment.UserName, ChiaveLogCPU, DefaultLogCPU))
        m_LogRAM = CBool(File.LeggiChiave(SezioneGenerale & "." & Environment.UserName, ChiaveLogRAM, DefaultLogRAM))
    End Sub

    ''' <summary>
    ''' Writes all five fields back, whether or not they changed since loading.
    ''' </summary>
    Public Sub ScriviConfigurazione()
        Dim File As SYVERIO.Applicazioni.SetupXML

        File = New SYVERIO.Applicazioni.SetupXML(Application.ExecutablePath)

        ' Scrive la configurazione.
        File.ScriviChiave(SezioneGenerale & "." & Environment.UserName, ChiaveVisualizzaIconaCPU, CInt(m_VisualizzaIconaCPU))
        ' Like every write here, CInt stores True as -1 and False as 0, the form that
        ' LeggiConfigurazione later turns back into a Boolean with CBool.
        File.ScriviChiave(SezioneGenerale & "." & Environment.UserName, ChiaveVisualizzaIconaRAM, CInt(m_VisualizzaIconaRAM))
        File.ScriviChiave(SezioneGenerale & "." & Environment.UserName, ChiaveSempreInPrimoPiano, CInt(m_SempreInPrimoPiano))
        File.ScriviChiave(SezioneGenerale & "." & Environment.UserName, ChiaveLogCPU, CInt(m_LogCPU))
        File.ScriviChiave(SezioneGenerale & "." & Environment.UserName, ChiaveLogRAM, CInt(m_LogRAM))
    End Sub

End Class
