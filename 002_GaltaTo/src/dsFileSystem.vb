' Creates a named directory one level above the running assembly's first module folder, ignoring
' every error so callers get no failure signal.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Reflection

Public Class dsFileSystem
    Public Sub CreateDir(ByVal argDirName As String)

        Dim strFileLoc As String
        Dim dirSrc As DirectoryInfo

        Try
            Dim mi As [Module] = System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0)

            ' Removing the module's file name leaves its folder with a trailing separator, so
            ' C:\app\bin\x.dll plus logs gives C:\app\bin\..\logs, which resolves to C:\app\logs.
            strFileLoc = mi.FullyQualifiedName.Replace(mi.Name, "")
            Dim strToDir As String = strFileLoc & "..\" & argDirName

            'Check if folders exist in destination
            Try
                dirSrc = New DirectoryInfo(strToDir)
            Catch
            End Try

            If dirSrc.Exists = False Then
                Try
                    Directory.CreateDirectory(strToDir)
                Catch ex As Exception

                End Try
            End If
        Catch
        End Try
    End Sub
End Class
