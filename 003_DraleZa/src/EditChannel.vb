''' <summary>
''' Holds a list of numeric channel subscription codes grouped by hundreds. Codes in one group share
''' the same leading digit, for example 201 to 208.
''' </summary>
Public Class EditChannel

    ''' <summary>
    ''' Every group except the 3xx group ends with a member numbered x99 whose name ends in
    ''' REQUIRED.
    ''' </summary>
    Enum ChannelSubscriptionEnum
        PLANNews = 201
        PLANConcerts = 202
        PLANU2 = 203
        PLANKylie = 204
        PLANElvis = 205
        PLANJennifer = 206
        PLANEnrique = 207
        PLANSantana = 208
        PLANREQUIRED = 299

        MEDIACENTERSports = 301
        MEDIACENTERMovies = 302
        MEDIACENTERMusic = 303

        LORRORIAMusicVideos = 401
        EMINEMD12RecordingStudio = 402
        LORRORIALoseYourself = 403
        EMINEMREQUIRED = 499

        ROXANNEBlondes = 601
        ROXANNEAsian = 602
        ROXANNEbrunettes = 603
        ROXANNEgirlongirl = 604
        ROXANNEredheads = 605
        ROXANNEAmateur = 606
        ROXANNEREQUIRED = 699

        FIFTYCENTMusicVideos = 701
        FIFTYCENTREQUIRED = 799
    End Enum

End Class
