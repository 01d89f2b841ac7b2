Namespace net.dalrivel.reporter.DraleZa

    ''' <summary>
    ''' The registration questions; each value is the QuestionID stored in USERINFO and uploaded.
    ''' </summary>
    Public Enum eUserInfoModel
        infoGender = 1
        infoBdayMonth = 2
        infoBdayYear = 3
    End Enum

End Namespace
