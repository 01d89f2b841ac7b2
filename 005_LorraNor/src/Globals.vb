''' <summary>
''' Holds application-wide settings and flags used by frmMaster: window and toolbar sizes, colors,
''' the file group ID range and the Jet database connection string, all passed into the media
''' player, plus flags such as MissingRequiredFiles that the load routine sets.
''' </summary>
Module Globals
	Public ShowFileMissingImage As Boolean
	Public MissingRequiredFiles As Boolean
	Public VideoisNew As Boolean
	Public GrouphasNewVideos As Boolean

	''' <summary>
	''' The load routine adds groups 401 to 404 and 495, all inside this range.
	''' </summary>
	Public gMinGroupID As Integer = 401
	Public gMaxGroupID As Integer = 498
	Public gConnectionString As String = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & Application.StartupPath + "\..\binex\dalrivelEX.dsd;Jet OLEDB:Database Password=DATABASE_PASSWORD"
	Public gDalrivelID As Integer = 44444
    Public gGUID As String = "{112D8FC4-3E15-489c-980F-B73C632E5BE6}"
	Public gMaxSetsPerChannel As Integer = 3
	''' <summary>
	''' 499 lies just above the range; frmMaster checks for it and adds it last.
	''' </summary>
	Public gRequiredGroupID As Integer = 499
	Public dsafilename As String = "44444.dsa"
	Public gMPBackColor As System.Drawing.Color = System.Drawing.Color.Black
	Public gMMBackColor As System.Drawing.Color = System.Drawing.Color.Black
	Public gMMTextandBoxColor As System.Drawing.Color = System.Drawing.Color.White
	Public gToolbarOffset As Integer = 400
	Public gToolbarTop As Integer = 0
	Public gToolbarHeight As Integer = 75
	Public gShowEditChannels As Boolean = True
	Public gOpenMaximized As Boolean = False
	Public gTopBarHeight As Integer = 118
	Public gShowFullScreen As Boolean = True
	Public gShowStop As Boolean = False
	Public gTotalWidth As Integer = 800
	Public gTotalHeight As Integer = 600
    ''' <summary>
    ''' Typed as Object, so frmMaster casts these with CType before passing them to the media
    ''' player.
    ''' </summary>
    Public gBrowserToolbarBackColor As Object = System.Drawing.Color.Black
    Public gChannelNewColor As Object = System.Drawing.ColorTranslator.FromHtml("#003366")

End Module
