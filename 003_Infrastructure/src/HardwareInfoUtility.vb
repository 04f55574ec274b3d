' Reads hardware identifiers through WMI queries on the root\CIMV2 namespace: the processor ID,
' the baseboard serial number and the volume serial of drive C. Each function stands alone. Each
' starts from an empty string and returns that empty string when its query raises a
' ManagementException.
Imports System
Imports System.Management

Public Class HardwareInfoUtility

    Public Shared Function GetCPUID() As String
        Dim CPUID As String = ""
        Try
            Dim MOS As New ManagementObjectSearcher("root\CIMV2", "SELECT * FROM Win32_Processor")
            ' When the query returns several objects, as on a machine with more than one
            ' processor, each one overwrites the previous value. The value returned is therefore
            ' the last one enumerated.
            For Each MO As ManagementObject In MOS.Get
                CPUID = CStr(MO("ProcessorID"))
            Next
        Catch mgex As ManagementException
        End Try
        Return CPUID
    End Function

    Public Shared Function GetMotherboardSN() As String
        Dim MainboardSN As String = ""
        Try
            Dim MOS As New ManagementObjectSearcher("root\CIMV2", "SELECT * FROM Win32_BaseBoard")
            For Each MO As ManagementObject In MOS.Get
                MainboardSN = CStr(MO("SerialNumber"))
            Next
        Catch mgex As ManagementException
        End Try
        Return MainboardSN
    End Function

    Public Shared Function GetHardDiskVolumeSN() As String
        Dim HarddiskSN As String = ""
        Try
            Dim MOS As New ManagementObjectSearcher("root\CIMV2", "SELECT * FROM Win32_LogicalDisk where deviceID='c:'")
            For Each MO As ManagementObject In MOS.Get
                HarddiskSN = CStr(MO("VolumeSerialNumber"))
            Next
        Catch mgex As ManagementException
        Catch ex As NotImplementedException
            ' Mono has no WMI: no drive serial, as when the query fails.
        End Try
        Dim i As Integer
        ' Left-pads with zeros to 16 characters. An 8-character serial gets 8 zeros. A serial of
        ' 16 or more characters runs the loop zero times and stays as it is.
        For i = 0 To 16 - HarddiskSN.Length - 1
            HarddiskSN = "0" & HarddiskSN
        Next
        Return HarddiskSN
    End Function

End Class
