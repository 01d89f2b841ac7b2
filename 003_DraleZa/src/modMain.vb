''' <summary>
''' Holds one connection string and a set of flags that any code in the project can read or set.
''' </summary>
Module modMain
    Public gConnectionString As String
    Public ShowFileMissingImage As Boolean
    Public MissingRequiredFiles As Boolean
    Public VideoisNew As Boolean
    Public GrouphasNewVideos As Boolean
    Public ShowInstructions As Boolean
End Module
