' Stand-in for the Windows readings: reads the Linux /proc files that the stand-in counters and WMI
' classes answer from.
Friend Module ProcFile

    ''' <summary>
    ''' A value of /proc/meminfo in bytes, e.g. "MemTotal:  16318412 kB" gives 16318412 × 1024.
    ''' </summary>
    Friend Function LeggiMeminfo(ByVal Nome As String) As Long
        For Each Riga As String In IO.File.ReadAllLines("/proc/meminfo")
            If Riga.StartsWith(Nome & ":") Then
                Return CLng(Riga.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)(1)) * 1024
            End If
        Next
        Throw New InvalidOperationException(Nome & " is not in /proc/meminfo")
    End Function

    ''' <summary>
    ''' The processor times of the first line of /proc/stat ("cpu user nice system idle iowait irq
    ''' softirq steal ..."), in clock ticks since boot.
    ''' </summary>
    Friend Function LeggiTempiCPU() As Long()
        Dim Campi As String() = IO.File.ReadAllLines("/proc/stat")(0).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim Tempi(7) As Long
        For i As Integer = 0 To 7
            Tempi(i) = CLng(Campi(i + 1))
        Next
        Return Tempi
    End Function

End Module
