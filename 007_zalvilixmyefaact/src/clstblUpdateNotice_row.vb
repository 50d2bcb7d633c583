''' <summary>
''' Holds one update notice as an integer Id, a title and a URL. These start at -1 and empty strings
''' until the loading dictionary copies a row's columns in.
''' </summary>
Public Class clstblUpdateNotice_row
    Private proId As Integer = -1
    Private proTitle As String = String.Empty
    Private proUrl As String = String.Empty

    Public Property Id As Integer
        Get
            Return proId
        End Get
        Set(value As Integer)
            proId = value
        End Set
    End Property

    Public Property Title As String
        Get
            Return proTitle
        End Get
        Set(value As String)
            proTitle = value
        End Set
    End Property

    Public Property Url As String
        Get
            Return proUrl
        End Get
        Set(value As String)
            proUrl = value
        End Set
    End Property

End Class
