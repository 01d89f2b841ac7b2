''' <summary>
''' Plain data holder for one file set on the server, pairing its identifiers and group with display
''' text, a thumbnail reference and ordering and update values. Each value sits in a private field
''' behind a read/write property with no validation, defaults or change notification, so whatever a
''' caller assigns is returned unchanged.
''' </summary>
Public Class ServerFileSet
    Private mFileSetID As Integer
    Property FileSetID() As Integer
        Get
            Return mFileSetID
        End Get
        Set(ByVal Value As Integer)
            mFileSetID = Value
        End Set
    End Property

    Private mGroupID As Integer
    Property GroupID() As Integer
        Get
            Return mGroupID
        End Get
        Set(ByVal Value As Integer)
            mGroupID = Value
        End Set
    End Property

    Private mThumbnail As String
    Property Thumbnail() As String
        Get
            Return mThumbnail
        End Get
        Set(ByVal Value As String)
            mThumbnail = Value
        End Set
    End Property

    Private mSetName As String
    Property SetName() As String
        Get
            Return mSetName
        End Get
        Set(ByVal Value As String)
            mSetName = Value
        End Set
    End Property

    Private mDescription As String
    Property Description() As String
        Get
            Return mDescription
        End Get
        Set(ByVal Value As String)
            mDescription = Value
        End Set
    End Property

    Private mPriority As Integer
    Property Priority() As Integer
        Get
            Return mPriority
        End Get
        Set(ByVal Value As Integer)
            mPriority = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as an Integer, so any number is accepted; nothing here maps it to true or false.
    ''' </summary>
    Private mShouldUpdate As Integer
    Property ShouldUpdate() As Integer
        Get
            Return mShouldUpdate
        End Get
        Set(ByVal Value As Integer)
            mShouldUpdate = Value
        End Set
    End Property

End Class
