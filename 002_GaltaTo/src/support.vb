' Shared helpers for registry access, desktop icon updates, launching PlayMedia.exe and checking
' for a sibling program folder. Registry work comes in two styles: Declare-based functions that
' take a root handle constant and open and close the key on each call, and
' Microsoft.Win32.Registry wrappers that mostly swallow errors and return "" or do nothing. The
' system ID helpers are built on the local-machine wrappers, and UpdateDesktopIconEX reads and
' writes through the classes-root wrappers.
Imports System.Windows.Forms

Module support

    ''' <summary>
    ''' Public flags visible to the whole program; each starts False and nothing in this module
    ''' changes them.
    ''' </summary>
    Public LanlevexRCT3Exists As Boolean
    Public PlanExists As Boolean
    Public MediaCenterExists As Boolean
    Public BrilaRenExists As Boolean
    Public LorroriaExists As Boolean
    Public MineDexExists As Boolean
    Public FenritroExists As Boolean
    Public GalterenExists As Boolean
    Public RamsExists As Boolean
    Public BuccaneersExists As Boolean
    Public FoxSportsExists As Boolean
    Public FiftyCentExists As Boolean

    Private Const CSIDL_TEMPLATES As Integer = &H15
    Private Const CSIDL_STARTMENU As Integer = &HB
    Private Const CSIDL_FAVORITES As Integer = &H6
    Private Const CSIDL_DESKTOPDIRECTORY As Integer = &H10
    Private Const SHCNF_PATH As Long = 1
    Private Const SHCNE_UPDATEDIR As Long = 4096
    Private Const SHCNE_UPDATEITEM As Long = 8192
    Private Const SHCNE_UPDATEIMAGE As Long = 32768
    Private Const SHCNF_DWORD As Long = 3

    ''' <summary>
    ''' Predefined root handle values, passed as argRoot or hKey to the Declare-based registry
    ''' functions.
    ''' </summary>
    Public Const HKEY_CLASSES_ROOT As Integer = &H80000000
    Public Const HKEY_CURRENT_USER As Integer = &H80000001
    Public Const HKEY_LOCAL_MACHINE As Integer = &H80000002
    Public Const HKEY_USERS As Integer = &H80000003
    Public Const HKEY_PERFORMANCE_DATA As Integer = &H80000004

    Public Const STANDARD_RIGHTS_READ As Integer = &H20000
    Public Const STANDARD_RIGHTS_WRITE As Integer = &H20000
    Public Const STANDARD_RIGHTS_EXECUTE As Integer = &H20000
    Public Const STANDARD_RIGHTS_REQUIRED As Integer = &HF0000
    Public Const STANDARD_RIGHTS_ALL As Integer = &H1F0000
    Public Const SYNCHRONIZE As Integer = &H100000

    Public Const KEY_QUERY_VALUE As Integer = &H1
    Public Const KEY_SET_VALUE As Integer = &H2
    Public Const KEY_CREATE_SUB_KEY As Integer = &H4
    Public Const KEY_ENUMERATE_SUB_KEYS As Integer = &H8
    Public Const KEY_NOTIFY As Integer = &H10
    Public Const KEY_CREATE_LINK As Integer = &H20
    ''' <summary>
    ''' KEY_READ works out to &amp;H20019 (&amp;H20000 Or &amp;H1 Or &amp;H8 Or &amp;H10), and
    ''' KEY_WRITE works out to &amp;H20006; masking out SYNCHRONIZE changes neither, since neither
    ''' has that bit set.
    ''' </summary>
    Public Const KEY_READ As Integer = ((STANDARD_RIGHTS_READ Or KEY_QUERY_VALUE Or KEY_ENUMERATE_SUB_KEYS Or KEY_NOTIFY) And (Not SYNCHRONIZE))
    Public Const KEY_WRITE As Integer = ((STANDARD_RIGHTS_WRITE Or KEY_SET_VALUE Or KEY_CREATE_SUB_KEY) And (Not SYNCHRONIZE))
    Public Const KEY_EXECUTE As Integer = (KEY_READ And (Not SYNCHRONIZE))
    ''' <summary>
    ''' &amp;H1F0000 Or &amp;H3F gives &amp;H1F003F, and clearing SYNCHRONIZE (&amp;H100000) leaves
    ''' &amp;HF003F.
    ''' </summary>
    Public Const KEY_ALL_ACCESS As Integer = ((STANDARD_RIGHTS_ALL Or KEY_QUERY_VALUE Or KEY_SET_VALUE Or KEY_CREATE_SUB_KEY Or KEY_ENUMERATE_SUB_KEYS Or KEY_NOTIFY Or KEY_CREATE_LINK) And (Not SYNCHRONIZE))

    Public Const REG_NONE As Integer = 0
    Public Const REG_SZ As Integer = 1
    Public Const REG_EXPAND_SZ As Integer = 2
    Public Const REG_BINARY As Integer = 3
    Public Const REG_DWORD As Integer = 4
    Public Const REG_DWORD_LITTLE_ENDIAN As Integer = 4
    Public Const REG_DWORD_BIG_ENDIAN As Integer = 5
    Public Const REG_LINK As Integer = 6
    Public Const REG_MULTI_SZ As Integer = 7
    Public Const REG_RESOURCE_LIST As Integer = 8
    Public Const REG_FULL_RESOURCE_DESCRIPTOR As Integer = 9
    Public Const REG_RESOURCE_REQUIREMENTS_LIST As Integer = 10

    Public Structure ITEMIDLIST
        Public mkid As ShortItemId
    End Structure

    Public Structure ShortItemId
        Public cb As Long
        Public abID As Byte
    End Structure

    Public Declare Function SHGetPathFromIDList Lib "shell32.dll" (ByVal pidl As Long, ByVal pszPath As String) As Long
    Private Declare Function SHGetSpecialFolderLocation Lib "shell32" (ByVal hwndOwner As Long, ByVal nFolder As Long, ByVal pidl As Long) As Long
    Private Declare Sub SHChangeNotify Lib "shell32.dll" (ByVal wEventId As Integer, ByVal uFlags As Integer, ByVal dwItem1 As IntPtr, ByVal dwItem2 As IntPtr)
    Private Declare Function SHGetSpecialFolderLocationD Lib "shell32.dll" Alias "SHGetSpecialFolderLocation" (ByVal hwndOwner As Long, ByVal nFolder As Long, ByRef ppidl As Long) As Long

    Public Declare Function RegOpenKeyEx Lib "advapi32.dll" Alias "RegOpenKeyExA" (ByVal hKey As Long, ByVal lpSubKey As String, ByVal ulOptions As Long, ByVal samDesired As Long, ByRef phkResult As Long) As Long
    ''' <summary>
    ''' Two overloads share one API entry point; the compiler picks one by the lpData argument: a
    ''' String buffer for text values, or a Long passed by reference for DWORD values.
    ''' </summary>
    Public Declare Function RegQueryValueEx Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Long, ByVal lpValueName As String, ByVal lpReserved As Long, ByRef lpType As Long, ByVal lpData As String, ByRef lpcbData As Long) As Long
    Public Declare Function RegQueryValueEx Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Long, ByVal lpValueName As String, ByVal lpReserved As Long, ByRef lpType As Long, ByRef lpData As Long, ByRef lpcbData As Long) As Long
    Public Declare Function RegCloseKey Lib "advapi32.dll" (ByVal hKey As Long) As Long
    Public Declare Function RegSetValueEx Lib "advapi32.dll" Alias "RegSetValueExA" (ByVal hKey As Long, ByVal lpValueName As String, ByVal Reserved As Long, ByVal dwType As Long, ByVal lpData As String, ByVal cbData As Long) As Long
    ''' <summary>
    ''' As with RegQueryValueEx, a String argument writes text and a Long passed by reference writes
    ''' a DWORD with cbData 4.
    ''' </summary>
    Public Declare Function RegSetValueEx Lib "advapi32.dll" Alias "RegSetValueExA" (ByVal hKey As Long, ByVal lpValueName As String, ByVal Reserved As Long, ByVal dwType As Long, ByRef lpData As Long, ByVal cbData As Long) As Long
    Public Declare Function RegCreateKeyEx Lib "advapi32.dll" Alias "RegCreateKeyExA" (ByVal hKey As Long, ByVal lpSubKey As String, ByVal Reserved As Long, ByVal lpClass As String, ByVal dwOptions As Long, ByVal samDesired As Long, ByVal lpSecurityAttributes As Long, ByRef phkResult As Long, ByRef lpdwDisposition As Long) As Long
    Public Declare Function RegDeleteKey Lib "advapi32.dll" Alias "RegDeleteKeyA" (ByVal hKey As Long, ByVal lpSubKey As String) As Long
    Public Declare Function CopyFile Lib "kernel32" Alias "CopyFileA" (ByVal lpExistingFileName As String, ByVal lpNewFileName As String, ByVal bFailIfExists As Long) As Long


    ''' <summary>
    ''' Reads the default value of HKCR\CLSID\{argGuid}\DefaultIcon as "path,index" and rewrites
    ''' only the index when it differs. For example, "C:\x.dll,3" with argIndex 5 becomes
    ''' "C:\x.dll,5", while an empty or missing value leaves the registry untouched.
    ''' </summary>
    Public Sub UpdateDesktopIconEX(ByVal argDalriVelID As Long, ByVal argGuid As String, ByVal argIndex As Long)
        Dim strCurValue As String
        Dim intCurIndex As Long
        Dim intPos As Long
        Dim strNewVal As String
        strCurValue = GetRegStringExDotNet("CLSID\" & argGuid & "\DefaultIcon", "")
        If strCurValue.Length = 0 Then
            Exit Sub
        End If
        ' A path with no comma names the file's first icon, index 0.
        If InStr(strCurValue, ",") = 0 Then strCurValue = strCurValue & ",0"
        intPos = InStr(strCurValue, ",")
        ' Parses the text after the first comma; Trim lets "x.dll, 3" read as 3, and a non-numeric
        ' index throws out of this Sub because nothing here catches it.
        intCurIndex = CInt(Trim(Mid(strCurValue, intPos + 1)))
        If intCurIndex = argIndex Then
            Exit Sub
        End If
        ' Left keeps everything up to and including the comma, so only the index part is replaced.
        strNewVal = Left(strCurValue, intPos) & argIndex
        SetRegStringExDotNet("CLSID\" & argGuid & "\DefaultIcon", "", strNewVal)

    End Sub

    Public Sub RefreshDeskTop()

        ' Both item pointers are zero and the flags are 0, so the notification names no particular
        ' file or folder.
        SHChangeNotify(&H8000000, 0, IntPtr.Zero, IntPtr.Zero)


        Exit Sub

    End Sub


    ''' <summary>
    ''' Opens argPathKey under argRoot for reading and fetches argPath according to ExpectedType. A
    ''' failed open returns "" whatever the type; REG_SZ gives the text or "", REG_DWORD gives the
    ''' number or 0, and any other type leaves the result as Nothing.
    ''' </summary>
    Public Function GetRegString(ByVal argRoot As Long, ByVal argPathKey As String, ByVal argPath As String, ByVal ExpectedType As Long) As Object
        Dim nRetVal As Long
        Dim hKey As Long
        Dim lpValue As String
        Dim lpType As Long
        Dim nSize As Long    ' length of value
        Dim lpData As Long


        nRetVal = RegOpenKeyEx(argRoot, argPathKey, 0, KEY_READ, hKey)
        If Not nRetVal = 0 Then
            GetRegString = ""
            Exit Function
        End If
        ' A 255-character buffer of nulls; nSize tells the API its size. The result is cut at the
        ' first null, and a longer value makes the query fail and return "".
        lpValue = New String(Chr(0), 255)
        nSize = Len(lpValue)

        Select Case ExpectedType


            Case REG_SZ
                nRetVal = RegQueryValueEx(hKey, argPath, 0&, lpType, lpValue, nSize)
                If nRetVal = 0 Then
                    GetRegString = Left$(lpValue, InStr(lpValue, vbNullChar) - 1)
                Else
                    GetRegString = ""
                End If
            Case REG_DWORD
                nRetVal = RegQueryValueEx(hKey, argPath, 0&, lpType, lpData, 4)
                If nRetVal = 0 Then
                    GetRegString = lpData
                Else
                    GetRegString = 0
                End If

            Case Else

        End Select
        ' Reached on every path after a successful open; the open-failure path exits before a
        ' handle exists.
        RegCloseKey(hKey)
    End Function

    ''' <summary>
    ''' Expects a key handle the caller already opened and will close. Any nonzero API result maps
    ''' to 0, so a stored 0 and a failure look the same.
    ''' </summary>
    Public Function GetRegDWORD(ByVal hKey As Long, ByVal lpValueName As String) As Long
        Dim dwVal As Long
        Dim nResult As Long
        Dim dwType As Long
        Dim data As Long
        dwVal = 0
        nResult = RegQueryValueEx(hKey, lpValueName, dwVal, dwType, data, 4)
        If nResult > 0 Then
            Return 0
        End If

        Return data
    End Function

    ''' <summary>
    ''' The result reflects only the open: 0 after a write attempt, -1 if the key could not be
    ''' opened. The key must already exist, since it is opened rather than created.
    ''' </summary>
    Public Function SetRegString(ByVal argRoot As Long, ByVal argPathKey As String, ByVal argPath As String, ByVal argNewValue As String) As Long
        Dim nRetVal As Long
        Dim hKey As Long

        nRetVal = RegOpenKeyEx(argRoot, argPathKey, 0, KEY_WRITE, hKey)
        If nRetVal = 0 Then
            nRetVal = RegSetValueEx(hKey, argPath, 0, REG_SZ, argNewValue, Len(argNewValue))
            RegCloseKey(hKey)
            Return 0
        Else
            Return -1
        End If


    End Function


    ''' <summary>
    ''' Same as SetRegString, but it stores REG_EXPAND_SZ and returns the open's own error code on
    ''' failure.
    ''' </summary>
    Public Function SetRegStringExtended(ByVal argRoot As Long, ByVal argPathKey As String, ByVal argPath As String, ByVal argNewValue As String) As Long
        Dim nRetVal As Long
        Dim hKey As Long

        nRetVal = RegOpenKeyEx(argRoot, argPathKey, 0, KEY_WRITE, hKey)
        If nRetVal = 0 Then
            nRetVal = RegSetValueEx(hKey, argPath, 0, REG_EXPAND_SZ, argNewValue, Len(argNewValue))
            RegCloseKey(hKey)
            Return 0
        Else
            Return nRetVal
        End If


    End Function

    ''' <summary>
    ''' Writes a 4-byte REG_DWORD through the Long overload; it returns 0 after the attempt or the
    ''' open's error code.
    ''' </summary>
    Public Function SetRegDWORD(ByVal argRoot As Long, ByVal argPathKey As String, ByVal argPath As String, ByVal argNewValue As Long) As Long
        Dim nRetVal As Long
        Dim hKey As Long

        nRetVal = RegOpenKeyEx(argRoot, argPathKey, 0, KEY_WRITE, hKey)
        If nRetVal = 0 Then
            nRetVal = RegSetValueEx(hKey, argPath, 0, REG_DWORD, argNewValue, 4)
            RegCloseKey(hKey)
            Return 0
        Else
            Return nRetVal
        End If


    End Function

    ''' <summary>
    ''' The result of RegDeleteKey is not passed back, so the function returns the Long default of
    ''' 0.
    ''' </summary>
    Public Function DeleteRegKey(ByVal argRoot As Long, ByVal argPathKey As String) As Long

        RegDeleteKey(argRoot, argPathKey)
    End Function


    ''' <summary>
    ''' Reads under HKEY_CLASSES_ROOT, where argValueName "" means the key's default value. A
    ''' missing key returns "" directly; a missing value leaves ok as Nothing, so ToString throws
    ''' and the Catch also returns "".
    ''' </summary>
    Function GetRegStringExDotNet(ByVal argKey As String, ByVal argValueName As String) As Object
        Try
            Dim rk As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot
            Dim ok As Object
            Dim sk As Microsoft.Win32.RegistryKey = rk.OpenSubKey(argKey)
            If sk Is Nothing Then
                Return ""
            Else
                ok = sk.GetValue(argValueName)
                Return ok.ToString
            End If

        Catch
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' A missing key or a missing value returns "".
    ''' </summary>
    Function GetRegStringLocalMachine(ByVal argKey As String, ByVal argValueName As String) As Object

        ' There is no Try here, so errors such as denied access reach the caller.
        Dim rk As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
        Dim ok As Object
        Dim sk As Microsoft.Win32.RegistryKey = rk.OpenSubKey(argKey)
        If sk Is Nothing Then
            Return ""
        Else
            ok = sk.GetValue(argValueName)
            Return Convert.ToString(ok)
        End If

    End Function

    ''' <summary>
    ''' Opens the key writable under HKEY_CLASSES_ROOT and writes its default (unnamed) value, the
    ''' slot UpdateDesktopIconEX reads. A missing key yields Nothing, and the resulting exception,
    ''' like any access error, is swallowed, so the caller gets no sign of failure.
    ''' </summary>
    Sub SetRegStringExDotNet(ByVal argKey As String, ByVal argValueName As String, ByVal argValue As String)

        Try
            Dim rk As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot
            Dim sk As Microsoft.Win32.RegistryKey = rk.OpenSubKey(argKey, True)
            sk.SetValue("", argValue)
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Writes a named value under HKEY_LOCAL_MACHINE; the key must already exist, and every failure
    ''' is swallowed silently.
    ''' </summary>
    Sub SetRegStringLocalMachine(ByVal argKey As String, ByVal argValueName As String, ByVal argValue As String)

        Try
            Dim rk As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
            Dim sk As Microsoft.Win32.RegistryKey = rk.OpenSubKey(argKey, True)
            sk.SetValue(argValueName, argValue)

        Catch
        End Try

    End Sub


    Function GetSpecialFolder(ByVal CSIDL As Long, Optional ByVal argCallingHandle As Long = 0) As String

        Dim dwLength As Long
        Dim retvalue As Long

        retvalue = SHGetSpecialFolderLocation(argCallingHandle, CSIDL_DESKTOPDIRECTORY, dwLength)

    End Function

''' <summary>
''' The system ID is kept as AccumValue under HKLM\Software\DalriVel.
''' </summary>
Public Function GetSystemIDFromRegistry() As String

        Return GetRegStringLocalMachine("Software\DalriVel", "AccumValue")

    End Function


    ''' <summary>
    ''' Writes the value that GetSystemIDFromRegistry reads back; without HKLM write access or an
    ''' existing Software\DalriVel key, nothing is stored and no error surfaces.
    ''' </summary>
    Public Sub SetSystemIDToRegistry(ByVal argSystemID As String)
        SetRegStringLocalMachine("Software\DalriVel", "AccumValue", argSystemID)
    End Sub

    ''' <summary>
    ''' Starts PlayMedia.exe from this assembly's folder with /P and the quoted file name, without
    ''' waiting for it. Every error, including a missing executable, is swallowed.
    ''' </summary>
    Public Sub PlayAudibleAlert(ByVal argFileName As String, Optional ByVal argDisplay As Boolean = False)
        Dim pid As Long

        Try
            Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim myModule As System.Reflection.Module = myAssembly.GetModules()(0)

            Dim Dir As String
            ' Removing the module name leaves the folder with its trailing backslash, so
            ' "C:\App\GaltaTo.exe" becomes "C:\App\".
            Dir = myModule.FullyQualifiedName.Replace(myModule.Name, "")
            Dim strCmdLine As String
            ' Quotes inside the name are removed so it stays one quoted argument; for example,
            ' a"b.wav is passed as /P "ab.wav".
            strCmdLine = Dir & "PlayMedia.exe /P """ & Replace(argFileName, """", "") & """"
            If argDisplay Then
                pid = Shell(strCmdLine, vbNormalFocus)
            Else
                pid = Shell(strCmdLine, vbNormalFocus)
            End If


        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Same launcher as PlayAudibleAlert, but it passes /R and no file argument.
    ''' </summary>
    Public Sub CallExternalRefresh(Optional ByVal argDisplay As Boolean = False)
        Dim pid As Long

        Try
            Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim myModule As System.Reflection.Module = myAssembly.GetModules()(0)

            Dim Dir As String
            Dir = myModule.FullyQualifiedName.Replace(myModule.Name, "")
            Dim strCmdLine As String
            strCmdLine = Dir & "PlayMedia.exe /R"
            If argDisplay Then
                pid = Shell(strCmdLine, vbNormalFocus)
            Else
                pid = Shell(strCmdLine, vbNormalFocus)
            End If


        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Checks for an executable named after the folder, inside a folder beside this assembly's own
    ''' folder. It returns False when the file is absent or when building the path throws.
    ''' </summary>
    Public Function CheckDalriVelExist(ByVal argDalriVelDir As String) As Boolean

        Dim lblnFileInfoOK As Boolean
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim myModule As System.Reflection.Module = myAssembly.GetModules()(0)

        Dim Dir As String
        Dir = myModule.FullyQualifiedName.Replace(myModule.Name, "")
        Try
            Dim siteExe As System.IO.FileInfo
            ' With the assembly in "C:\App\" and argDalriVelDir "Foo", this checks
            ' "C:\App\..\Foo\Foo.exe", which is C:\Foo\Foo.exe.
            siteExe = New System.IO.FileInfo(Dir & "..\" & argDalriVelDir & "\" & argDalriVelDir & ".exe")
            lblnFileInfoOK = siteExe.Exists
            siteExe = Nothing
        Catch



        End Try

        Return lblnFileInfoOK

    End Function
End Module
