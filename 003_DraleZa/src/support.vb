' Wraps Windows registry access in two ways. Declare bindings to the ANSI advapi32 functions back
' the GetReg/SetReg helpers, which take a root handle and open and close the key themselves.
' Microsoft.Win32.RegistryKey helpers are fixed to HKEY_CLASSES_ROOT, HKEY_LOCAL_MACHINE or
' HKEY_CURRENT_USER. UpdateDesktopIconEX chains the .NET pair: it reads a CLSID's DefaultIcon
' string, rewrites its index, writes it back and then raises a Shell notification so Explorer
' redraws icons. The file also holds a SOAP client proxy with synchronous and Begin/End calls to a
' web service.
Option Strict Off
Option Explicit On 
Imports Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices

Module support
    ''' <summary>
    ''' Predefined root key handles. The Declare helpers take one of these as argRoot, while the
    ''' .NET helpers use Registry.ClassesRoot, LocalMachine or CurrentUser instead.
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
    ''' Access masks are built from the standard Win32 bits with SYNCHRONIZE cleared. KEY_READ works
    ''' out to &amp;H20000 Or &amp;H1 Or &amp;H8 Or &amp;H10 = &amp;H20019, and KEY_WRITE to
    ''' &amp;H20000 Or &amp;H2 Or &amp;H4 = &amp;H20006. GetRegString opens with the first, and the
    ''' three SetReg helpers open with the second.
    ''' </summary>
    Public Const KEY_READ As Integer = ((STANDARD_RIGHTS_READ Or KEY_QUERY_VALUE Or KEY_ENUMERATE_SUB_KEYS Or KEY_NOTIFY) And (Not SYNCHRONIZE))
    Public Const KEY_WRITE As Integer = ((STANDARD_RIGHTS_WRITE Or KEY_SET_VALUE Or KEY_CREATE_SUB_KEY) And (Not SYNCHRONIZE))
    Public Const KEY_EXECUTE As Integer = ((KEY_READ) And (Not SYNCHRONIZE))
    ''' <summary>
    ''' &amp;H1F0000 Or &amp;H3F gives &amp;H1F003F, and removing the &amp;H100000 SYNCHRONIZE bit
    ''' leaves &amp;HF003F.
    ''' </summary>
    Public Const KEY_ALL_ACCESS As Integer = ((STANDARD_RIGHTS_ALL Or KEY_QUERY_VALUE Or KEY_SET_VALUE Or KEY_CREATE_SUB_KEY Or KEY_ENUMERATE_SUB_KEYS Or KEY_NOTIFY Or KEY_CREATE_LINK) And (Not SYNCHRONIZE))

    ''' <summary>
    ''' Registry value type codes passed as dwType or compared against ExpectedType; the helpers
    ''' here use only REG_SZ, REG_EXPAND_SZ and REG_DWORD.
    ''' </summary>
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

    'used to retrieve dalrivel icon id for LNK file
    '--
    'used to retrieve dalrivel icon id for LNK file
    '--
    Public Structure ShortItemId
        Dim cb As Long       'The size, in bytes, of the SHID structure.
        Dim abID As Byte    'Element of variable size.
    End Structure

    ''' <summary>
    ''' Holds a single ShortItemId, so it models only the first entry of a Shell item ID list.
    ''' </summary>
    Public Structure ITEMIDLIST
        Dim mkid As ShortItemId
    End Structure

    Private Const CSIDL_TEMPLATES As Integer = 21
    Private Const CSIDL_STARTMENU As Integer = 11
    Private Const CSIDL_FAVORITES As Integer = 6
    Private Const CSIDL_DESKTOPDIRECTORY As Integer = 16

    Private Const SHCNF_PATH As Long = &H1S
    Private Const SHCNE_UPDATEDIR = &H1000&
    Private Const SHCNE_UPDATEITEM = &H2000&
    Private Const SHCNE_UPDATEIMAGE = &H8000&
    Private Const SHCNF_DWORD As Long = &H3

    ''' <summary>
    ''' The two SHGetSpecialFolderLocation bindings differ in the third argument: the plain one
    ''' passes pidl ByVal, while the aliased D form passes ppidl ByRef so the function can write the
    ''' list pointer back to the caller.
    ''' </summary>
    Declare Function SHGetPathFromIDList Lib "shell32.dll" Alias "SHGetPathFromIDList" (ByVal pidl As Long, ByVal pszPath As String) As Long
    Private Declare Function SHGetSpecialFolderLocation Lib "shell32" (ByVal hwndOwner As Long, ByVal nFolder As Long, ByVal pidl As Long) As Long
    Private Declare Sub SHChangeNotify Lib "shell32.dll" Alias "SHChangeNotify" (ByVal wEventId As Integer, ByVal uFlags As Integer, ByVal dwItem1 As IntPtr, ByVal dwItem2 As IntPtr)
    Private Declare Function SHGetSpecialFolderLocationD Lib "shell32" Alias "SHGetSpecialFolderLocation" (ByVal hwndOwner As Long, ByVal nFolder As Long, ByRef ppidl As Long) As Long

    ''' <summary>
    ''' The A aliases select the ANSI entry points, so String arguments are marshaled as single-byte
    ''' text and a string's character count equals its byte count.
    ''' </summary>
    Public Declare Function RegOpenKeyEx Lib "advapi32.dll" Alias "RegOpenKeyExA" (ByVal hKey As Long, ByVal lpSubKey As String, ByVal ulOptions As Long, ByVal samDesired As Long, ByRef phkResult As Long) As Long
    ''' <summary>
    ''' Two overloads of one entry point: VB picks the String form when the data argument is a
    ''' String buffer and the ByRef Long form when it is a Long, so one name reads both text and
    ''' DWORD values.
    ''' </summary>
    Public Declare Function RegQueryValueEx Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Long, ByVal lpValueName As String, ByVal lpReserved As Long, ByRef lpType As Long, ByVal lpData As String, ByRef lpcbData As Long) As Long
    Public Declare Function RegQueryValueEx Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Long, ByVal lpValueName As String, ByVal lpReserved As Long, ByRef lpType As Long, ByRef lpData As Long, ByRef lpcbData As Long) As Long
    Public Declare Function RegCloseKey Lib "advapi32.dll" (ByVal hKey As Long) As Long
    ''' <summary>
    ''' RegSetValueEx is overloaded the same way: a String is sent as text bytes, and a ByRef Long
    ''' as a 4-byte DWORD.
    ''' </summary>
    Public Declare Function RegSetValueEx Lib "advapi32.dll" Alias "RegSetValueExA" (ByVal hKey As Long, ByVal lpValueName As String, ByVal Reserved As Long, ByVal dwType As Long, ByVal lpData As String, ByVal cbData As Long) As Long
    Public Declare Function RegSetValueEx Lib "advapi32.dll" Alias "RegSetValueExA" (ByVal hKey As Long, ByVal lpValueName As String, ByVal Reserved As Long, ByVal dwType As Long, ByRef lpData As Long, ByVal cbData As Long) As Long
    Public Declare Function RegCreateKeyEx Lib "advapi32.dll" Alias "RegCreateKeyExA" (ByVal hKey As Long, ByVal lpSubKey As String, ByVal Reserved As Long, ByVal lpClass As String, ByVal dwOptions As Long, ByVal samDesired As Long, ByVal lpSecurityAttributes As Long, ByRef phkResult As Long, ByRef lpdwDisposition As Long) As Long
    Public Declare Function RegDeleteKey Lib "advapi32.dll" Alias "RegDeleteKeyA" (ByVal hKey As Long, ByVal lpSubKey As String) As Long
    Public Declare Function CopyFile Lib "kernel32" Alias "CopyFileA" (ByVal lpExistingFileName As String, ByVal lpNewFileName As String, ByVal bFailIfExists As Long) As Long

    ''' <summary>
    ''' Reads the DefaultIcon default value under HKEY_CLASSES_ROOT\CLSID\&lt;argGuid&gt;,
    ''' expected as "path,index", and rewrites only the index. For "shell32.dll,5", ci is 12 and
    ''' index is 5. With argIndex 7 the new value is "shell32.dll,7". argDalriVelID and
    ''' argCallingHAndle are not used.
    ''' </summary>
    Public Sub UpdateDesktopIconEX(ByVal argDalriVelID As Long, ByVal argGuid As String, ByVal argIndex As Long, Optional ByVal argCallingHAndle As Long = 0)
        Dim iconstr As String
        Dim ci As Long
        Dim index As Long
        Dim newstr As String

        iconstr = GetRegStringExDotNet("CLSID\" & argGuid & "\DefaultIcon", "")
        ' A missing key or value gives "", and there is no icon to change. A path with no comma
        ' names the file's first icon, index 0. Trim lets "path, 5" parse.
        If iconstr.Length = 0 Then Exit Sub
        If InStr(iconstr, ",") = 0 Then iconstr = iconstr & ",0"
        ci = InStr(iconstr, ",")
        index = CInt(Trim(Mid(iconstr, ci + 1)))
        If index = argIndex Then
            Exit Sub
        Else
            newstr = Left(iconstr, ci) & CStr(argIndex)
            SetRegStringExDotNet("CLSID\" & argGuid & "\DefaultIcon", "", newstr)
            RefreshDeskTop()
        End If

    End Sub
    ''' <summary>
    ''' Opens argPathKey under argRoot for reading and queries the value argPath. With REG_SZ it
    ''' returns the text up to the first null, or "" if the query fails. With REG_DWORD it returns
    ''' the number, or 0 on failure. A key that cannot be opened gives "" for either type, and any
    ''' other ExpectedType leaves the result Nothing. The return type is Object, so callers get a
    ''' String or a number depending on ExpectedType.
    ''' </summary>
    Public Function GetRegString(ByVal argRoot As Long, ByVal argPathKey As String, ByVal argPath As String, ByVal ExpectedType As Long)     'Specify REG_SZ or REG_DWORD in ExpectedType

        Dim retVal As Long
        Dim hKey As Long
        Dim dwType As Long
        Dim lpcbData As Long
        Dim rtnValue As String
        Dim result As Long
        Dim rtnLongValue As Long


        retVal = RegOpenKeyEx(argRoot, argPathKey, 0, KEY_READ, hKey)

        If retVal = 0 Then  'OK

            result = 0
            ' The receive buffer is 255 null characters, and lpcbData holds its size.
            rtnValue = New String(Chr(0), 255)
            lpcbData = Len(rtnValue)

            Select Case ExpectedType
                Case REG_SZ
                    ' Both branches leave with Exit Do, so the loop body runs exactly once.
                    Do
                        retVal = RegQueryValueEx(hKey, argPath, 0, dwType, rtnValue, lpcbData)
                        If retVal = 0 Then
                            ' The buffer keeps trailing nulls after the value; cutting at the
                            ' first Chr(0) turns "abc" followed by nulls into "abc".
                            rtnValue = Left(rtnValue, InStr(rtnValue, Chr(0)) - 1)
                            GetRegString = rtnValue
                            Exit Do
                        Else
                            GetRegString = ""
                            Exit Do
                        End If
                    Loop
                Case REG_DWORD
                    ' The 4 is a DWORD's byte size, passed as lpcbData, and the value lands in
                    ' rtnLongValue through the ByRef Long overload.
                    retVal = RegQueryValueEx(hKey, argPath, 0, dwType, rtnLongValue, 4)
                    If retVal = 0 Then
                        GetRegString = rtnLongValue
                    Else
                        GetRegString = 0
                    End If
                Case Else
                    'Input error
            End Select

            ' Only the opened path closes the key; when the open fails there is no handle to
            ' close.
            RegCloseKey(hKey)

        Else
            Return ""   'String registry value is not interesting
        End If

    End Function

    ''' <summary>
    ''' Reads a DWORD from a key the caller has already opened and still owns; this function neither
    ''' opens nor closes hKey. Any nonzero Win32 error code yields 0, so a stored 0 and a missing
    ''' value look the same to the caller.
    ''' </summary>
    Public Function GetRegDWORD(ByVal hKey As Long, ByVal lpValueName As String) As Long
        Dim retVal As Long
        Dim lpReserved As Long          'Must be 0
        Dim lpType As Long              'Variable to receive type of value
        Dim lpData As Long              'Variabel to receive string value

        retVal = RegQueryValueEx(hKey, lpValueName, lpReserved, lpType, lpData, 4)

        If retVal > 0 Then
            Return 0
        Else
            Return lpData
        End If
    End Function


    ''' <summary>
    ''' Opens an existing key for write and stores argNewValue as REG_SZ; it does not create the
    ''' key. It returns -1 when the open fails and 0 otherwise, because the write's own status is
    ''' not examined.
    ''' </summary>
    Public Function SetRegString(ByVal argRoot As Long, ByVal argPathKey As String, ByVal argPath As String, ByVal argNewValue As String) As Long

        Dim Result As Long
        Dim hKey As Long

        Result = RegOpenKeyEx(argRoot, argPathKey, 0, KEY_WRITE, hKey)

        If Result = 0 Then  'OK
            ' cbData is Len of the text; the ANSI call uses one byte per character, so "abc" gives
            ' 3.
            RegSetValueEx(hKey, argPath, 0, REG_SZ, argNewValue, Len(argNewValue))
            RegCloseKey(hKey)
            Return 0

        Else
            Return -1   'Unable to open key
        End If

    End Function

    ''' <summary>
    ''' Same steps as SetRegString, but stores REG_EXPAND_SZ and, on an open failure, returns the
    ''' Win32 error code itself rather than -1.
    ''' </summary>
    Public Function SetRegStringExtended(ByVal argRoot As Long, ByVal argPathKey As String, ByVal argPath As String, ByVal argNewValue As String) As Long

        Dim Result As Long
        Dim hKey As Long

        Result = RegOpenKeyEx(argRoot, argPathKey, 0, KEY_WRITE, hKey)

        If Result = 0 Then  'OK
            RegSetValueEx(hKey, argPath, 0, REG_EXPAND_SZ, argNewValue, Len(argNewValue))
            RegCloseKey(hKey)
            Return 0

        Else
            Return Result   'Unable to open key
        End If

    End Function

    ''' <summary>
    ''' Stores a 4-byte REG_DWORD in an existing key, returning 0 once the key opens or the open's
    ''' error code otherwise.
    ''' </summary>
    Public Function SetRegDWORD(ByVal argRoot As Long, ByVal argPathKey As String, ByVal argPath As String, ByVal argNewValue As Long) As Long

        Dim Result As Long
        Dim hKey As Long

        Result = RegOpenKeyEx(argRoot, argPathKey, 0, KEY_WRITE, hKey)

        If Result = 0 Then  'OK
            RegSetValueEx(hKey, argPath, 0, REG_DWORD, argNewValue, 4)
            RegCloseKey(hKey)
            Return 0

        Else
            Return Result   'Unable to open key
        End If

    End Function

    Public Function DeleteRegKey(ByVal argRoot As Long, ByVal argPathKey As String) As Long
        Dim retVal As Long

        RegDeleteKey(argRoot, argPathKey)

        Return retVal
    End Function

    ''' <summary>
    ''' Reads a value under HKEY_CLASSES_ROOT. A missing key gives "", and a missing value comes
    ''' back from GetValue as Nothing, which Convert.ToString turns into "". A numeric value becomes
    ''' decimal text, so 5 becomes "5". An empty argValueName reads the key's default value, as
    ''' UpdateDesktopIconEX does.
    ''' </summary>
    Public Function GetRegStringExDotNet(ByVal argKey As String, ByVal argValueName As String)
        Dim returnValue As Object
        Dim key1 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot
        Dim key2 As Microsoft.Win32.RegistryKey = key1.OpenSubKey(argKey)


        If key2 Is Nothing Then
            returnValue = ""
        Else
            Dim o As Object
            o = key2.GetValue(argValueName)
            returnValue = Convert.ToString(o)
        End If

        Return returnValue

    End Function

    ''' <summary>
    ''' Same lookup as GetRegStringExDotNet under HKEY_LOCAL_MACHINE; GetSystemIDFromRegistry reads
    ''' through it.
    ''' </summary>
    Public Function GetRegStringLocalMachine(ByVal argKey As String, ByVal argValueName As String)
        Dim returnValue As Object
        Dim key1 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
        Dim key2 As Microsoft.Win32.RegistryKey = key1.OpenSubKey(argKey)


        If key2 Is Nothing Then
            returnValue = ""
        Else
            Dim o As Object
            o = key2.GetValue(argValueName)
            returnValue = Convert.ToString(o)
        End If

        Return returnValue

    End Function
    ''' <summary>
    ''' Despite its name, returns the HKEY_CURRENT_USER value as text, not a number: a DWORD of 1
    ''' comes back as "1", and a missing key or value gives "".
    ''' </summary>
    Public Function GetRegDWORDCurrentUser(ByVal argKey As String, ByVal argValueName As String)
        Dim returnValue As Object
        Dim key1 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
        Dim key2 As Microsoft.Win32.RegistryKey = key1.OpenSubKey(argKey)

        If key2 Is Nothing Then
            returnValue = ""
        Else
            Dim o As Object
            o = key2.GetValue(argValueName)
            returnValue = Convert.ToString(o)
        End If

        Return returnValue

    End Function

    ''' <summary>
    ''' Always writes the key's default value; argValueName is not used. UpdateDesktopIconEX
    ''' depends on this, because it reads with an empty name. Any failure, including a missing key
    ''' or denied write access, is swallowed.
    ''' </summary>
    Public Sub SetRegStringExDotNet(ByVal argKey As String, ByVal argValueName As String, ByVal argValue As String)
        Try
            Dim key1 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot
            Dim key2 As Microsoft.Win32.RegistryKey = key1.OpenSubKey(argKey, True)
            key2.SetValue("", argValue)
        Catch
        End Try


    End Sub
    ''' <summary>
    ''' Opens the existing key as writable and sets argValueName. OpenSubKey returns Nothing for a
    ''' missing key, so SetValue then throws and the empty Catch discards the error; the key is
    ''' never created.
    ''' </summary>
    Public Sub SetRegStringLocalMachine(ByVal argKey As String, ByVal argValueName As String, ByVal argValue As String)
        Try
            Dim key1 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
            Dim key2 As Microsoft.Win32.RegistryKey = key1.OpenSubKey(argKey, True)
            key2.SetValue(argValueName, argValue)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Same as SetRegStringLocalMachine under HKEY_CURRENT_USER, with the same silent handling of
    ''' missing keys and access errors.
    ''' </summary>
    Public Sub SetRegStringCurrentUser(ByVal argKey As String, ByVal argValueName As String, ByVal argValue As String)
        Try
            Dim key1 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
            Dim key2 As Microsoft.Win32.RegistryKey = key1.OpenSubKey(argKey, True)
            key2.SetValue(argValueName, argValue)
        Catch
        End Try
    End Sub
    Public Function GetSpecialFolder(ByVal CSIDL As Long, Optional ByVal argCallingHandle As Long = 0) As String


        Dim lngItemID As Long
        Dim lResult As Long

        lResult = SHGetSpecialFolderLocation(argCallingHandle, CSIDL_DESKTOPDIRECTORY, lngItemID)

    End Function

    ''' <summary>
    ''' Returns "" when Software\DalriVel is absent under HKEY_LOCAL_MACHINE.
    ''' </summary>
    Public Function GetSystemIDFromRegistry() As String
        GetSystemIDFromRegistry = GetRegStringLocalMachine("Software\DalriVel", "AccumValue")
    End Function
    ''' <summary>
    ''' Has no effect if Software\DalriVel does not exist. Errors, such as lacking write access
    ''' to HKEY_LOCAL_MACHINE, raise nothing to the caller.
    ''' </summary>
    Public Sub SetSystemIDToRegistry(ByVal argSystemID As String)
        SetRegStringLocalMachine("Software\DalriVel", "AccumValue", argSystemID)
    End Sub

    ''' <summary>
    ''' Sends the Shell association-changed event (&amp;H8000000) with flags 0 and no item pointers,
    ''' which prompts Explorer to reload icons. UpdateDesktopIconEX calls this after rewriting
    ''' DefaultIcon.
    ''' </summary>
    Public Sub RefreshDeskTop()
        SHChangeNotify(&H8000000, 0, IntPtr.Zero, IntPtr.Zero)
    End Sub

End Module

Public Class Class1

    '6_3_05
End Class

Namespace net.dalrivel.ageverify
    ''' <summary>
    ''' SOAP client proxy on SoapHttpClientProtocol. Each operation has a synchronous method that
    ''' calls Invoke and returns element 0 of the response array, plus a Begin/End pair for
    ''' asynchronous use; each End call must receive the IAsyncResult its Begin returned.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Web.Services.WebServiceBindingAttribute(Name:="JaldeLiaSoap", [Namespace]:="http://tempuri.org/JaldeLia/JaldeLia")> _
    Public Class JaldeLia
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            ' Every new proxy targets this fixed endpoint; assigning Url afterwards points it at
            ' another server.
            MyBase.Url = "http://ageverify.example/JaldeLia/JaldeLia.asmx"
        End Sub

        ''' <summary>
        ''' The attribute sets the SOAP action and wraps the four integers in a literal document
        ''' element named after the operation; the reply's integer is cast from results(0).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/JaldeLia/JaldeLia/InsertUserInfo", RequestNamespace:="http://tempuri.org/JaldeLia/JaldeLia", ResponseNamespace:="http://tempuri.org/JaldeLia/JaldeLia", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function InsertUserInfo(ByVal argDalriVelID As Integer, ByVal argQuestionID As Integer, ByVal argSystemID As Integer, ByVal argValue As Integer) As Integer
            Dim results() As Object = Me.Invoke("InsertUserInfo", New Object() {argDalriVelID, argQuestionID, argSystemID, argValue})
            Return CType(results(0), Integer)
        End Function

        Public Function BeginInsertUserInfo(ByVal argDalriVelID As Integer, ByVal argQuestionID As Integer, ByVal argSystemID As Integer, ByVal argValue As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return MyBase.BeginInvoke("InsertUserInfo", New Object() {argDalriVelID, argQuestionID, argSystemID, argValue}, callback, asyncState)
        End Function

        Public Function EndInsertUserInfo(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), Integer)
        End Function

        ''' <summary>
        ''' Same call shape as InsertUserInfo with two integer arguments; the service's integer is
        ''' returned as is, with no checking here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/JaldeLia/JaldeLia/VerifyAge", RequestNamespace:="http://tempuri.org/JaldeLia/JaldeLia", ResponseNamespace:="http://tempuri.org/JaldeLia/JaldeLia", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function VerifyAge(ByVal argDalriVelID As Integer, ByVal argSystemID As Integer) As Integer
            Dim results() As Object = Me.Invoke("VerifyAge", New Object() {argDalriVelID, argSystemID})
            Return CType(results(0), Integer)
        End Function

        Public Function BeginVerifyAge(ByVal argDalriVelID As Integer, ByVal argSystemID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return MyBase.BeginInvoke("VerifyAge", New Object() {argDalriVelID, argSystemID}, callback, asyncState)
        End Function

        Public Function EndVerifyAge(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), Integer)
        End Function

    End Class

End Namespace
