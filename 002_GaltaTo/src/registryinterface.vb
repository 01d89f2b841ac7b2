Imports Microsoft.Win32

Public Class RegistryInterface


    ''' <summary>
    ''' Removes HKLM\Software\MyApp. DeleteSubKey with True throws if the key is missing, and the
    ''' Finally still closes the parent. The message box and the True result are reached only after
    ''' a successful delete.
    ''' </summary>
    Public Function DeleteRegKey() As Boolean
        Dim rkSub As RegistryKey = Registry.LocalMachine.OpenSubKey("Software", True)

        Try
            rkSub.DeleteSubKey("MyApp", True)
        Finally
            rkSub.Close()
        End Try
        MsgBox("Deleted subkey MyApp")
        Return True
    End Function

    Public Function AddRegKey(ByVal argKeyName As String, ByVal argSubKeyName As String) As Boolean
        Dim rkSub As RegistryKey = Registry.LocalMachine.OpenSubKey(argKeyName, True)

        ' CreateSubKey also opens a subkey that already exists, so repeated calls leave a single
        ' subkey.
        rkSub.CreateSubKey(argSubKeyName).Close()
        rkSub.Close()
        Return True
    End Function

    Public Function Createregvalues() As Boolean
        Dim rkSub As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\MyApp", True)
        Dim iValue As Decimal

        rkSub.SetValue("AppName", "MyRegApp")
        ' The 0.0 default stands in for a missing Version value.
        iValue = rkSub.GetValue("Version", 0.0)

        ' Version is raised only when it is below 1.1, so a higher stored version is kept.
        If iValue < 1.1 Then
            rkSub.SetValue("Version", 1.1)
        End If
        rkSub.Close()
        MsgBox("Created values Version and AppName")
        Return True
    End Function
End Class
