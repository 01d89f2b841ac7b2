''' <summary>
''' Declares a form with no members of its own beyond those of Form.
''' </summary>
Public Class SendtoFriend

    Inherits System.Windows.Forms.Form

End Class
