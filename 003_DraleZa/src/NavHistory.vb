''' <summary>
''' Holds a navigation history as an array of entries, each pairing a URL with the kind of target it
''' opens. The class only stores the array; adding and trimming entries is left to callers.
''' </summary>
Public Class NavHistory
    Public Enum NavTypeEnum
        BrowserBased = 1
        MediaPlayer = 2
        News = 3
        Link = 4
        ''' <summary>
        ''' These names are aliases: Browser and navUrl equal BrowserBased (1), and navMneName
        ''' equals MediaPlayer (2), so a stored value can't show which name was used.
        ''' </summary>
        Browser = BrowserBased
        navUrl = BrowserBased
        navMneName = MediaPlayer
    End Enum

    Public Class NavItem
        Private mNavType As NavTypeEnum
        Private mURL As String

        Public Property NavType() As NavTypeEnum
            Get

                NavType = mNavType

            End Get
            Set(ByVal Val As NavTypeEnum)

                mNavType = Val

            End Set
        End Property
        Public Property URL() As String
            Get

                URL = mURL

            End Get
            Set(ByVal Val As String)

                mURL = Val

            End Set
        End Property

    End Class

    Private mNavItems As NavItem()

    Public Property NavItems() As NavItem()
        Get

            NavItems = mNavItems

        End Get
        Set(ByVal Val As NavItem())

            mNavItems = Val

        End Set
    End Property


End Class
