''' <summary>
''' Describes a toolbar: its height, its background color as a hex string, and the buttons on it.
''' </summary>
Public Class Toolbar
    Private mvarBackColor As String 'local copy
    Private mvarToolBarItems() As ToolbarItem 'local copy
    Private mvarHeight As Integer 'local copy
    Public Property Height() As Integer
        Get

            Height = mvarHeight

        End Get
        Set(ByVal Val As Integer)

            mvarHeight = Val

        End Set
    End Property

    Public Property BackColor() As String
        Get

            Return mvarBackColor

        End Get
        Set(ByVal Val As String)

            mvarBackColor = Val

        End Set
    End Property

    Public Property ToolBarItems() As ToolbarItem()
        Get

            Return mvarToolBarItems

        End Get
        Set(ByVal Val As ToolbarItem())

            mvarToolBarItems = Val

        End Set
    End Property

    ''' <summary>
    ''' Sets fixed defaults, black and 80 pixels, whatever group ID is passed.
    ''' </summary>
    Public Sub Load(ByVal argDalriVelID As Integer)
        BackColor = "#000000"
        Height = 80

    End Sub

    ''' <summary>
    ''' Appends one item by copying into an array one slot longer. With three items, for example,
    ''' the upper bound goes from 2 to 3 and argT lands at index 3. A Nothing array first becomes a
    ''' single slot.
    ''' </summary>
    Private Sub AddToolBarItem(ByVal argT As ToolbarItem)
        Dim t() As ToolbarItem


        If ToolBarItems Is Nothing Then
            ReDim t(0)

            ToolBarItems = t
        Else
            t = ToolBarItems
            ReDim Preserve t(ToolBarItems.GetUpperBound(0) + 1)
            ToolBarItems = t
        End If
        ToolBarItems(ToolBarItems.GetUpperBound(0)) = argT


    End Sub
End Class
