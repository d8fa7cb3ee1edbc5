Imports System.Management

Public Class clsComputerInfo

    'The processor id from WMI; "" where WMI can't answer (Mono has none), and ReadProductKey fills the key itself.
    Public Function GetProcessorId() As String
        Try
            For Each Processor As ManagementObject In New ManagementObjectSearcher("SELECT ProcessorId FROM Win32_Processor").Get()
                Return Processor("ProcessorId") & ""
            Next
        Catch ex As Exception
        End Try
        Return ""
    End Function
End Class
