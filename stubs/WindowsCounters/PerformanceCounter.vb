' Stand-in for the Windows performance counters (System.Diagnostics.PerformanceCounter), which Mono
' does not serve here. It lies in the global namespace, so frmDati's calls find it before the
' framework's, and answers from /proc with only the counters frmDati reads.
Public Class PerformanceCounter
    Implements IDisposable

    Private ReadOnly m_Categoria As String
    Private ReadOnly m_Contatore As String

    Public Sub New(ByVal CategoryName As String, ByVal CounterName As String)
        m_Categoria = CategoryName
        m_Contatore = CounterName
    End Sub

    Public Sub New(ByVal CategoryName As String, ByVal CounterName As String, ByVal InstanceName As String)
        Me.New(CategoryName, CounterName)
    End Sub

    ''' <summary>
    ''' "Memory" / "Available Bytes": MemAvailable of /proc/meminfo in bytes.
    ''' </summary>
    Public ReadOnly Property RawValue() As Long
        Get
            If m_Categoria = "Memory" AndAlso m_Contatore = "Available Bytes" Then
                Return LeggiMeminfo("MemAvailable")
            End If
            Throw New InvalidOperationException("No raw value for " & m_Categoria & "\" & m_Contatore)
        End Get
    End Property

    ''' <summary>
    ''' "Processor" / "% Processor Time": the busy and the total processor time since boot, idle and
    ''' iowait being the time not busy.
    ''' </summary>
    Public Function NextSample() As CounterSample
        If m_Categoria = "Processor" AndAlso m_Contatore = "% Processor Time" Then
            Dim Tempi As Long() = LeggiTempiCPU()
            Dim Totale As Long = 0
            For Each Tempo As Long In Tempi
                Totale += Tempo
            Next
            Return New CounterSample(Totale - Tempi(3) - Tempi(4), Totale)
        End If
        Throw New InvalidOperationException("No sample for " & m_Categoria & "\" & m_Contatore)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class

''' <summary>
''' Stand-in for System.Diagnostics.CounterSample: a busy time and the total time it was taken in.
''' </summary>
Public Structure CounterSample

    Private ReadOnly m_Occupato As Long
    Private ReadOnly m_Totale As Long

    Public Sub New(ByVal Occupato As Long, ByVal Totale As Long)
        m_Occupato = Occupato
        m_Totale = Totale
    End Sub

    ''' <summary>
    ''' The busy share, in percent, of the time between two samples; 0 when the older one is the
    ''' empty sample, as on Windows.
    ''' </summary>
    Public Shared Function Calculate(ByVal Precedente As CounterSample, ByVal Successivo As CounterSample) As Single
        If Precedente.m_Totale = 0 OrElse Successivo.m_Totale = Precedente.m_Totale Then
            Return 0
        End If
        Return CSng((Successivo.m_Occupato - Precedente.m_Occupato) / (Successivo.m_Totale - Precedente.m_Totale) * 100)
    End Function

End Structure
