' Stand-in for WMI's registry provider (no WMI here; Mono's GetObject binds no moniker), built
' into 001 only where the build is not on Windows. This GetObject is found before
' Interaction.GetObject: the moniker of StdRegProv returns a provider that writes to Mono's
' registry; any other moniker goes on to Interaction.GetObject.
Public Module WmiStandIn
    Public Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
        If PathName IsNot Nothing AndAlso PathName.StartsWith("winmgmts:", StringComparison.OrdinalIgnoreCase) AndAlso PathName.EndsWith(":StdRegProv", StringComparison.OrdinalIgnoreCase) Then
            Return New StdRegProv()
        End If
        Return Interaction.GetObject(PathName, [Class])
    End Function
End Module

Public Class StdRegProv
    Private Const HKEY_LOCAL_MACHINE As Integer = &H80000002

    ' Returns 0 on success, as WMI does; 2 for a hive other than HKEY_LOCAL_MACHINE.
    Public Function SetStringValue(ByVal hDefKey As Integer, ByVal sSubKeyName As String, ByVal sValueName As String, ByVal sValue As String) As Integer
        If hDefKey <> HKEY_LOCAL_MACHINE Then Return 2
        Using schluessel As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(sSubKeyName)
            schluessel.SetValue(sValueName, sValue)
        End Using
        Return 0
    End Function
End Class
