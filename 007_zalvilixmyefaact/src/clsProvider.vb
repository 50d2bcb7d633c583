''' <summary>
''' Holds one customer's ID and name, with -1 and an empty string marking an object that has not
''' been filled.
''' </summary>
Public Class clsProvider
    Private proCustomerID As Integer = -1
    Private proName As String = String.Empty
    Public Property CustomerID As Integer
        Get
            Return proCustomerID
        End Get
        Set(value As Integer)
            proCustomerID = value
        End Set
    End Property
    Public Property Name As String
        Get
            Return proName
        End Get
        Set(value As String)
            proName = value
        End Set
    End Property
End Class
