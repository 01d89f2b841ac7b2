' Loads one channel group and its file sets from a local Jet database reached through OLE DB.
' LoadFileGroup opens a connection and asks DbInterface for two readers. The first supplies the
' group name and image. The second lists file set IDs, and each ID goes to a new FileSet that
' loads itself. Errors are not thrown to the caller; they are left in LastError and LastErrorDesc,
' which callers must check after each load.
Imports System.Data.OleDb
Public Class FileGroup
    Private mFileSets() As DraleZa.FileSet
    Private mGroupImage As String
    Private mGroupID As Integer
    Private mLastError As Integer
    Private mLastErrorDesc As String
    Private mGroupName As String

    Public Property GroupName() As String
        Get

            GroupName = mGroupName

        End Get
        Set(ByVal Val As String)

            mGroupName = Val

        End Set
    End Property

    Public Property LastErrorDesc() As String
        Get

            LastErrorDesc = mLastErrorDesc

        End Get
        Set(ByVal Val As String)

            mLastErrorDesc = Val

        End Set
    End Property


    Public Property LastError() As Integer
        Get

            LastError = mLastError

        End Get
        Set(ByVal Val As Integer)

            mLastError = Val

        End Set
    End Property


    Public Property FileSets() As FileSet()
        Get

            FileSets = mFileSets

        End Get
        Set(ByVal Val As FileSet())

            mFileSets = Val

        End Set
    End Property


    Public Property GroupImage() As String
        Get

            GroupImage = mGroupImage

        End Get
        Set(ByVal Val As String)

            mGroupImage = Val

        End Set
    End Property


    Public Property GroupID() As Integer
        Get

            GroupID = mGroupID

        End Get
        Set(ByVal Val As Integer)

            mGroupID = Val

        End Set
    End Property

    Public Sub OldLoadFileGroup(ByVal argGroupID As Integer, ByVal argFileSetIndexStart As Integer, ByVal argFileSetIndexEnd As Integer)

    End Sub
    ''' <summary>
    ''' Fills this object for argGroupID, passing the index range through to
    ''' DbInterface.GetFileGroupDr unchanged. The database file is found in a binex folder beside
    ''' the parent of argApplicationPath, so that argument must be the folder the program runs from.
    ''' </summary>
    Public Sub LoadFileGroup(ByVal argGroupID As Integer, ByVal argFileSetIndexStart As Integer, ByVal argFileSetIndexEnd As Integer, ByVal argApplicationPath As String)
        ' Progress marker. Each step sets it, and a failure appends it to LastErrorDesc after "z="
        ' so the failing step can be found; a bad FileSetID column, for example, ends in "; z=11".
        Dim il As Integer
        Dim strConnectionString As String
        Dim db As DbInterface
        Dim MyCon As OleDbConnection
        il = 0
        Try
            strConnectionString = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & argApplicationPath & "\..\binex\" & "dalrivelEX.dsd" & ";Jet OLEDB:Database Password=YOUR_DB_PASSWORD"


            MyCon = New OleDbConnection(strConnectionString)
            MyCon.Open()
            LastError = 0
            LastErrorDesc = ""

            il = 1
            db = New DbInterface(strConnectionString)

            il = 2
            il = 3
            ' With the True flag only the first row is read, and it supplies the group's name and
            ' image; if no row comes back, GroupID, GroupName and GroupImage keep their old
            ' values.
            Dim dr As OleDbDataReader = db.GetFileGroupDr(MyCon, argGroupID, argFileSetIndexStart, argFileSetIndexEnd, True)

            il = 4
            If dr.Read() = True Then
                GroupID = argGroupID
                mGroupImage = dr.GetString(dr.GetOrdinal("GroupImage"))
                GroupName = dr.GetString(dr.GetOrdinal("GroupName"))
            End If
            dr.Close()

            il = 5
            Dim filesetndx As Integer
            filesetndx = 0
            il = 6
            ' The same call with False yields one row per file set in the group.
            dr = db.GetFileGroupDr(MyCon, argGroupID, argFileSetIndexStart, argFileSetIndexEnd, False)

            il = 7
            While dr.Read()
                il = 8


                Dim filesetid As Integer
                ' Grows the array by one each row and keeps earlier entries. On the first row it
                ' cuts any array left by an earlier load down to one slot, and with no rows
                ' FileSets keeps its prior value.
                ReDim Preserve Me.FileSets(filesetndx)

                il = 9
                FileSets(filesetndx) = New FileSet

                il = 10

                il = 11
                filesetid = dr.GetInt32(dr.GetOrdinal("FileSetID"))


                il = 12
                FileSets(filesetndx).LoadFileSet(filesetid, argApplicationPath)
                ' Each file set's status overwrites the group's, so after the loop LastError and
                ' LastErrorDesc reflect only the last file set loaded.
                Me.LastErrorDesc = FileSets(filesetndx).LastErrorDesc
                Me.LastError = FileSets(filesetndx).LastError
                il = 13
                filesetndx = filesetndx + 1
                il = 14
            End While
            il = 15
            dr.Close()
            db = Nothing
            MyCon.Close()
            MyCon = Nothing
        Catch
            LastErrorDesc = Err.Description & "; " & "z=" & il.ToString
            LastError = Err.Number
            db = Nothing
            ' MyCon is still Nothing if building the connection failed, hence the check.
            If MyCon IsNot Nothing Then MyCon.Close()
        End Try
    End Sub

End Class
