Imports System.Diagnostics
Imports VB = Microsoft.VisualBasic
Imports System.Reflection
Imports System.IO
Imports DAO

Partial Public Class GC

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Main entry point
    <STAThread()> _
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New GC())
    End Sub

    'Performs startup functions.
    Private Sub GC_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'This is the first form loaded, and invisible.
        Try
            CompactDSD()
        Catch
            End
        End Try
        End
    End Sub

    Private Sub CompactDSD()
        Dim Path As String
        Dim OldFileName As String
        Dim NewFileName As String
        Dim FileName As String
        Dim TimeStamp As String
        Dim engine As DBEngine
        Dim m As [Module]

        m = System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0)

        Path = m.FullyQualifiedName.Replace(m.Name, "")

        OldFileName = Path & "\" & "dalrivelEX.dsd"
        FileName = System.IO.Path.GetFileNameWithoutExtension(OldFileName)

        Try
            TimeStamp = Format(Now, "MMddyyyyHHmmss")
            NewFileName = Path & "\" & FileName & TimeStamp & ".mdb"
            ' Renaming first frees the original name; if this fails, nothing else runs.
            VB.FileSystem.Rename(OldFileName, NewFileName)

            engine = New DBEngineClass
            ' Compaction writes a fresh file; given no extension, it is named dalrivelEX.mdb, in the
            ' same folder, which the rename below expects.
            engine.CompactDatabase(NewFileName, Path & "\" & FileName, Reflection.Missing.Value, Reflection.Missing.Value, ";pwd=YOUR_DB_PASSWORD")

            VB.FileSystem.Rename(Path & "\" & "dalrivelEX.mdb", OldFileName)
            ' The timestamped copy is deleted only after the compacted file takes the original
            ' name; after any earlier failure the Catch gives it back that name.
            VB.FileSystem.Kill(NewFileName)
        Catch ex As Exception
            If Not System.IO.File.Exists(OldFileName) AndAlso System.IO.File.Exists(NewFileName) Then VB.FileSystem.Rename(NewFileName, OldFileName)
        End Try
    End Sub
End Class
