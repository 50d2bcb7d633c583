''' <summary>
''' Holds one training status as an integer id plus a status name and description. These default to
''' -1 and empty strings, so any column the loading dictionary skips as NULL keeps a recognizable
''' value. Nothing in this class assigns its Exception field.
''' </summary>
Public Class clstblTrngStatus_row
    Public Exception As Exception = Nothing
    Private proTrngStatusId As Integer = -1
    Private proTrngStatus As String = String.Empty
    Private proTrngStatusDesc As String = String.Empty

    Public Property TrngStatusId As Integer
        Get
            Return proTrngStatusId
        End Get
        Set(value As Integer)
            proTrngStatusId = value
        End Set
    End Property


    Public Property TrngStatus As String
        Get
            Return proTrngStatus
        End Get
        Set(value As String)
            proTrngStatus = value
        End Set
    End Property

    Public Property TrngStatusDesc As String
        Get
            Return proTrngStatusDesc
        End Get
        Set(value As String)
            proTrngStatusDesc = value
        End Set
    End Property


End Class
