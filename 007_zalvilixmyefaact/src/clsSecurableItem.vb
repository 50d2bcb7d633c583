''' <summary>
''' One securable item: its ID, description and type.
''' </summary>
Public Class clsSecurableItem
    ''' <summary>
    ''' ItemID and ItemTypeID start at -1 and ItemDesc at an empty string until assigned; each
    ''' setter stores whatever it is given, with no check.
    ''' </summary>
    Private proItemID As Integer = -1
    Private proItemDesc As String = String.Empty
    Private proItemTypeID As Integer = -1

    Public Property ItemID() As Integer
        Get
            Return proItemID
        End Get
        Set(ByVal Value As Integer)
            proItemID = Value
        End Set
    End Property

    Public Property ItemDesc() As String
        Get
            Return proItemDesc
        End Get
        Set(ByVal Value As String)
            ' Setting Nothing stores Nothing here and replaces the empty-string default.
            proItemDesc = Value
        End Set
    End Property

    Public Property ItemTypeID() As Integer
        Get
            Return proItemTypeID
        End Get
        Set(ByVal Value As Integer)
            proItemTypeID = Value
        End Set
    End Property
End Class
