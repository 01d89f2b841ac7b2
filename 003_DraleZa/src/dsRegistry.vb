Option Strict On
Option Explicit On

Public Class dsRegistry
    ''' <summary>
    ''' &amp;H80000000 is an Integer literal, so every value here is negative. For example,
    ''' HKEY_CLASSES_ROOT is -2147483648.
    ''' </summary>
    Enum Hive As Long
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

    ''' <summary>
    ''' Reads under argHive. A missing key and a missing value both give Nothing
    ''' instead of an error.
    ''' </summary>
    Function GetRegistryValue(ByVal argHive As Hive, ByVal argPath As String, ByVal argKey As String) As Object
        Dim myKey As Microsoft.Win32.RegistryKey

        Try
            myKey = Microsoft.Win32.RegistryKey.OpenBaseKey(CType(argHive, Microsoft.Win32.RegistryHive), Microsoft.Win32.RegistryView.Default).OpenSubKey(argPath, False)
            GetRegistryValue = myKey.GetValue(argKey)
            myKey.Close()
        Catch
            GetRegistryValue = Nothing
            ' myKey is Nothing when the key was missing, so this Close can throw and its error
            ' is ignored.
            Try
                myKey.Close()
            Catch ex As Exception

            End Try
        End Try
    End Function

    ''' <summary>
    ''' Writes under argHive and creates argPath if it is absent. Any failure, such as
    ''' denied write access, returns False instead of throwing.
    ''' </summary>
    Function SetRegistryValue(ByVal argHive As Hive, ByVal argPath As String, ByVal argKey As String, ByVal argValue As Object) As Boolean
        Dim myKey As Microsoft.Win32.RegistryKey

        Try
            Dim root As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(CType(argHive, Microsoft.Win32.RegistryHive), Microsoft.Win32.RegistryView.Default)
            myKey = root.OpenSubKey(argPath, True)
            If myKey Is Nothing Then
                myKey = root.CreateSubKey(argPath)
            End If
            myKey.SetValue(argKey, argValue)
            myKey.Close()
            SetRegistryValue = True
        Catch
            SetRegistryValue = False
            Try
                myKey.Close()
            Catch ex As Exception

            End Try
        End Try
    End Function
End Class
