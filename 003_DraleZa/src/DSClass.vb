''' <summary>
''' FileSet and ContentFile hold one set of files read from a Jet database. LoadFileSet fills this
''' FileSet in two passes over a single connection: one header row sets the set's own properties,
''' then each file row becomes a ContentFile appended to ContentFiles. Failures are not thrown. They
''' are stored in LastError and LastErrorDesc, and the step the load had reached is appended to the
''' description. LoadFileSet always returns this same instance, so after a failure the caller gets a
''' partly filled object.
''' </summary>
Public Class FileSet
    'Contains a collection of files
    Dim mFileSetID As Integer
    Dim mName As String
    Dim mContentFiles() As ContentFile
    Dim mGroupID As Integer
    Dim mThumbnail As String
    ''' <summary>
    ''' Holds Err.Number from the last failed load, and the next field holds its description.
    ''' </summary>
    Dim mLastError As Integer
    Dim mLastErrorDesc As String
    Dim mShowControls As Boolean

    Public Property LastErrorDesc() As String
        Get
            Return mLastErrorDesc
        End Get
        Set(ByVal Value As String)
            mLastErrorDesc = Value
        End Set
    End Property

    Public Property LastError() As Integer
        Get
            Return mLastError
        End Get
        Set(ByVal Value As Integer)
            mLastError = Value
        End Set
    End Property

    Public Property FileSetID() As Integer
        Get
            Return mFileSetID
        End Get
        Set(ByVal Value As Integer)
            mFileSetID = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the stored array itself. It stays Nothing until a load reads at least one file row.
    ''' </summary>
    Public Property ContentFiles() As ContentFile()
        Get
            Return mContentFiles
        End Get
        Set(ByVal Value() As ContentFile)
            mContentFiles = Value
        End Set
    End Property

    Public Property GroupID() As Integer
        Get
            Return mGroupID
        End Get
        Set(ByVal Value As Integer)
            mGroupID = Value
        End Set
    End Property

    Public Property Thumbnail() As String
        Get
            Return mThumbnail
        End Get
        Set(ByVal Value As String)
            mThumbnail = Value
        End Set
    End Property

    Public Function OldLoadFileSet(ByVal argFileSetID As Object) As FileSet

    End Function

    ''' <summary>
    ''' argApplicationPath is a folder. The database is found in a binex folder beside that folder.
    ''' </summary>
    Public Function LoadFileSet(ByVal argFileSetID As Integer, ByVal argApplicationPath As String) As FileSet
        ' Step marker set before each stage and reported as "y=" in LastErrorDesc. For example, ";
        ' y=3" means the failure happened while reading the header row.
        Dim x As Integer

        Dim dbConn As New OleDb.OleDbConnection
        Try
            ' For example, argApplicationPath C:\App resolves the data source to
            ' C:\binex\dalrivelEX.dsd.
            dbConn.ConnectionString = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & argApplicationPath & "\..\binex\dalrivelEX.dsd;Jet OLEDB:Database Password=<database-password>"
            dbConn.Open()

            x = 1
            ' Receives the same connection string, but the reads below run on dbConn, which is
            ' passed in explicitly.
            Dim dbIntf As New DraleZa.DbInterface("PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & argApplicationPath & "\..\binex\dalrivelEX.dsd;Jet OLEDB:Database Password=<database-password>")
            x = 2
            Dim dr As OleDb.OleDbDataReader = dbIntf.GetFileSetInfoDR(dbConn, argFileSetID, True)
            x = 3
            ' Only the first header row is used. If none comes back, the header properties keep
            ' their earlier values.
            If dr.Read Then
                FileSetID = dr.GetInt32(dr.GetOrdinal("FileSetID"))
                Name = dr.GetString(dr.GetOrdinal("Name"))
                ' GetString on a DBNull column throws, which sends control to the Catch with x
                ' still at 3.
                Thumbnail = dr.GetString(dr.GetOrdinal("Thumbnail"))
                GroupID = dr.GetInt32(dr.GetOrdinal("GroupID"))
            End If
            x = 4
            dr.Close()

            x = 5
            ' False selects the per-file rows read below, while True above selected the header
            ' row.
            dr = dbIntf.GetFileSetInfoDR(dbConn, argFileSetID, False)
            x = 6
            ' Starts at 0 and serves as both the next index and the running count.
            Dim i As Integer
            While dr.Read
                ' Grows the array by one slot per row, keeping the earlier entries. Three rows
                ' give indices 0 to 2.
                ReDim Preserve ContentFiles(i)
                ContentFiles(i) = New ContentFile
                ContentFiles(i).FileID = dr.GetInt32(dr.GetOrdinal("ContentFileID"))
                ContentFiles(i).PlayOrder = dr.GetInt32(dr.GetOrdinal("PlayOrder"))
                ContentFiles(i).fileName = dr.GetString(dr.GetOrdinal("FileName"))
                ' The Integer is stored in a Boolean field, so any non-zero value becomes True and
                ' reads back as -1. For example, 5 goes in and -1 comes out.
                ContentFiles(i).AllowControls = dr.GetInt32(dr.GetOrdinal("AllowControls"))
                ContentFiles(i).Status = dr.GetInt32(dr.GetOrdinal("Status"))

                i = i + 1
            End While
            x = 7
            dr.Close()

            dbConn.Close()
        Catch
            ' Uses the VB Err object, which the untyped Catch fills from the caught exception.
            LastErrorDesc = Err.Description & "; y=" & x.ToString
            LastError = Err.Number
            ' Closes the connection on the failure path as well as the success path.
            dbConn.Close()
        End Try
        Return Me
    End Function
End Class

Public Class ContentFile
    'Contains an individual file
    Dim mFileID As Integer
    Dim mFileName As String
    Dim mAllowControls As Boolean
    Dim mPlayOrder As Integer
    Dim mStatus As Integer

    Public Property Status() As Integer
        Get
            Return mStatus
        End Get
        Set(ByVal Value As Integer)
            mStatus = Value
        End Set
    End Property

    Public Property PlayOrder() As Integer
        Get
            Return mPlayOrder
        End Get
        Set(ByVal Value As Integer)
            mPlayOrder = Value
        End Set
    End Property

    Public Property AllowControls() As Integer
        Get
            Return mAllowControls
        End Get
        Set(ByVal Value As Integer)
            mAllowControls = Value
        End Set
    End Property

    Public Property FileID() As Integer
        Get
            Return mFileID
        End Get
        Set(ByVal Value As Integer)
            mFileID = Value
        End Set
    End Property

    Public Property fileName() As String
        Get
            Return mFileName
        End Get
        Set(ByVal Value As String)
            mFileName = Value
        End Set
    End Property
End Class
