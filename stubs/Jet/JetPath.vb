' Part of the Jet database stand-in (see OleDb.vb): finds the file a Windows path names.
Imports System.IO

Namespace Global.System.Data.OleDb

    Friend Module JetPath

        ''' <summary>
        ''' Turns a Windows path ("..\binex\dalrivelEX.dsd", in any letter case) into the path of the
        ''' file here. SQLite opens files in native code, which MONO_IOMAP does not reach.
        ''' </summary>
        Function Resolve(ByVal windowsPath As String) As String
            Dim full As String = Path.GetFullPath(windowsPath.Replace("\"c, "/"c))
            Dim current As String = "/"
            For Each part As String In full.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
                Dim entries As String() = If(Directory.Exists(current), Directory.GetFileSystemEntries(current), New String() {})
                Dim match As String = Array.Find(entries, Function(e) Path.GetFileName(e) = part)
                If match Is Nothing Then match = Array.Find(entries, Function(e) String.Equals(Path.GetFileName(e), part, StringComparison.OrdinalIgnoreCase))
                current = If(match, Path.Combine(current, part))
            Next
            Return current
        End Function

    End Module

End Namespace
