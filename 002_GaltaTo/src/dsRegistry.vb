' Reads and writes single registry values under a chosen hive and subkey path through
' Microsoft.Win32, turning any failure into Nothing or False instead of an exception. Both methods
' open the base key in the default view, work on one subkey, then close it.
Imports Microsoft.Win32

Public Class dsRegistry
    ''' <summary>
    ''' Values line up with the RegistryHive members, so the CType calls select the matching base
    ''' key directly.
    ''' </summary>
    Public Enum Hive As Long
        HKEY_CLASSES_ROOT = &H80000000
        HKEY_CURRENT_USER = &H80000001
        HKEY_LOCAL_MACHINE = &H80000002
        HKEY_USERS = &H80000003
        HKEY_PERFORMANCE_DATA = &H80000004
    End Enum

    Public Const HKEY_CLASSES_ROOT As Integer = &H80000000
    Public Const HKEY_CURRENT_USER As Integer = &H80000001
    Public Const HKEY_LOCAL_MACHINE As Integer = &H80000002
    Public Const HKEY_USERS As Integer = &H80000003
    Public Const HKEY_PERFORMANCE_DATA As Integer = &H80000004

    Public Function GetRegistryValue(ByVal argHive As dsRegistry.Hive, ByVal argPath As String, ByVal argKey As String) As Object

        Dim reg As RegistryKey

        Try
            ' Opened read-only; a missing subkey gives Nothing, so GetValue throws and the Catch
            ' returns Nothing.
            reg = RegistryKey.OpenBaseKey(CType(argHive, RegistryHive), RegistryView.Default).OpenSubKey(argPath, False)

            GetRegistryValue = reg.GetValue(argKey)

            reg.Close()

        Catch

            GetRegistryValue = Nothing

            Try
                reg.Close()
            Catch ex As Exception

            End Try
        End Try

    End Function

    Public Function SetRegistryValue(ByVal argHive As dsRegistry.Hive, ByVal argPath As String, ByVal argKey As String, ByVal argValue As Object) As Boolean

        Dim reg As RegistryKey

        Try
            Dim root As RegistryKey = RegistryKey.OpenBaseKey(CType(argHive, RegistryHive), RegistryView.Default)
            reg = root.OpenSubKey(argPath, True)

            ' OpenSubKey returns Nothing for a missing key. CreateSubKey makes it and returns it
            ' writable, as SetValue needs.
            If reg Is Nothing Then
                reg = root.CreateSubKey(argPath)
            End If

            ' SetValue picks the registry kind from argValue's runtime type, for example Integer
            ' as DWord and String as a string.
            reg.SetValue(argKey, argValue)

            reg.Close()

            SetRegistryValue = True

        Catch
            SetRegistryValue = False

            Try
                reg.Close()
            Catch ex As Exception

            End Try
        End Try

    End Function

End Class
