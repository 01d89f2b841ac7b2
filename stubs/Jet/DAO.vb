' Stand-in for DAO's DBEngine (the Jet engine's COM automation). CompactDatabase works on the
' SQLite file that stands in for the Jet database (see OleDb.vb).
Imports System.Data.OleDb
Imports System.IO
Imports System.Runtime.InteropServices
Imports Mono.Data.Sqlite

Namespace Global.DAO

    Public Interface DBEngine
        Sub CompactDatabase(ByVal SrcName As String, ByVal DstName As String, Optional ByVal DstLocale As Object = Nothing, Optional ByVal Options As Object = Nothing, Optional ByVal SrcLocale As Object = Nothing)
    End Interface

    Public Class DBEngineClass
        Implements DBEngine

        ''' <summary>
        ''' Writes a compacted copy of SrcName at DstName. As in Jet, a name with no extension gets
        ''' ".mdb", and an existing destination is an error. The password in SrcLocale is not checked.
        ''' </summary>
        Public Sub CompactDatabase(ByVal SrcName As String, ByVal DstName As String, Optional ByVal DstLocale As Object = Nothing, Optional ByVal Options As Object = Nothing, Optional ByVal SrcLocale As Object = Nothing) Implements DBEngine.CompactDatabase
            Dim source As String = JetPath.Resolve(SrcName)
            Dim destination As String = JetPath.Resolve(DstName)
            If Path.GetExtension(destination) = "" Then destination &= ".mdb"
            If Not File.Exists(source) Then Throw New COMException("Could not find file '" & SrcName & "'.", &H800A0BD0)
            If File.Exists(destination) Then Throw New COMException("Database already exists.", &H800A0C84)
            Using connection As New SqliteConnection("Data Source=" & source & ";Journal Mode=Wal")
                connection.Open()
                Using command As New SqliteCommand("VACUUM INTO ?", connection)
                    command.Parameters.Add(New SqliteParameter With {.Value = destination})
                    command.ExecuteNonQuery()
                End Using
            End Using
        End Sub
    End Class

End Namespace
