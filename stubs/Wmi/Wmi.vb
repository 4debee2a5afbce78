' Stand-in for WMI (System.Management), which is a Windows service: it answers Win32_BIOS from the
' firmware tables that Linux shows in /sys/class/dmi/id, or in the folder WMI_DMI_PATH names.
Imports System.IO

Namespace Global.System.Management

    Public Class ManagementObjectSearcher
        Private ReadOnly _query As String

        Public Sub New(ByVal scope As String, ByVal queryString As String)
            _query = queryString
        End Sub

        ''' <summary>
        ''' One row for Win32_BIOS, with SerialNumber from product_serial; no rows when that file
        ''' is missing or another class is asked for.
        ''' </summary>
        Public Function [Get]() As List(Of ManagementObject)
            Dim rows As New List(Of ManagementObject)
            Dim folder As String = If(Environment.GetEnvironmentVariable("WMI_DMI_PATH"), "/sys/class/dmi/id")
            Dim serialFile As String = Path.Combine(folder, "product_serial")
            If _query.EndsWith(" FROM Win32_BIOS", StringComparison.OrdinalIgnoreCase) AndAlso File.Exists(serialFile) Then
                Dim row As New ManagementObject
                row.Properties("SerialNumber") = File.ReadAllText(serialFile).Trim()
                rows.Add(row)
            End If
            Return rows
        End Function
    End Class

    Public Class ManagementObject
        Friend ReadOnly Properties As New Dictionary(Of String, Object)

        Public Function GetPropertyValue(ByVal propertyName As String) As Object
            Return Properties(propertyName)
        End Function
    End Class

End Namespace
