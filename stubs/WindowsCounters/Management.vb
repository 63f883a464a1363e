' Stand-in for WMI (System.Management), which Mono does not implement: answers the one query that
' frmDati makes, "select * from Win32_PhysicalMemory", from /proc/meminfo.
Namespace System.Management

    Public Class ObjectQuery

        Friend ReadOnly Testo As String

        Public Sub New(ByVal QueryString As String)
            Testo = QueryString
        End Sub

    End Class

    Public Class ManagementObjectSearcher
        Implements IDisposable

        Private ReadOnly m_Query As ObjectQuery

        Public Sub New(ByVal Query As ObjectQuery)
            m_Query = Query
        End Sub

        ''' <summary>
        ''' The machine's memory answers as one module whose Capacity is MemTotal in bytes.
        ''' </summary>
        Public Function [Get]() As ManagementObject()
            If String.Compare(m_Query.Testo, "select * from Win32_PhysicalMemory", True) <> 0 Then
                Throw New Global.System.NotSupportedException(m_Query.Testo)
            End If
            Dim Modulo As New ManagementObject
            Modulo.Proprieta("Capacity") = LeggiMeminfo("MemTotal")
            Return New ManagementObject() {Modulo}
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

    Public Class ManagementObject
        Implements IDisposable

        Friend ReadOnly Proprieta As New Global.System.Collections.Generic.Dictionary(Of String, Object)

        Default Public ReadOnly Property Item(ByVal PropertyName As String) As Object
            Get
                Return Proprieta(PropertyName)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
