Imports Microsoft.Win32

Public Class RegistryInterface


    Public Function DeleteRegKey() As Boolean
        Dim rkSub As RegistryKey = Registry.LocalMachine.OpenSubKey("Software", True)

        rkSub.DeleteSubKey("MyApp", True)
        rkSub.Close()
        MsgBox("Deleted subkey MyApp")
    End Function

    Public Function AddRegKey(ByVal argKeyName As String, ByVal argSubKeyName As String) As Boolean
        Dim rkSub As RegistryKey = Registry.LocalMachine.OpenSubKey(argKeyName, True)

        rkSub.CreateSubKey(argSubKeyName)
        rkSub.Close()
    End Function

    Public Function Createregvalues() As Boolean
        Dim rkSub As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\MyApp", True)
        Dim iValue As Decimal

        rkSub.SetValue("AppName", "MyRegApp")
        iValue = rkSub.GetValue("Version", 0.0)

        If iValue < 1.1 Then
            rkSub.SetValue("Version", 1.1)
        End If
        rkSub.Close()
        MsgBox("Created values Version and AppName")
    End Function
End Class
