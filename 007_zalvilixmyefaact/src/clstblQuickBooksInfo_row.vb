Imports System.Data.SqlClient
Imports zalvilix.sql
Imports zalvilix.security

''' <summary>
''' One installed QuickBooks version. -1 and empty strings mean the column was NULL or never set.
''' </summary>
Public Class clstblQuickBooksInfo_row
    ''' <summary>
    ''' Unlike the session class, this Exception is a public field, so any caller can overwrite it
    ''' directly.
    ''' </summary>
    Public Exception As System.Exception = Nothing
    Dim proQuickBooksId As Int32 = -1
    Dim proQuickBooksVersion As String = String.Empty
    Dim proQuickBooksExe As String = String.Empty

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Each property is a plain pass-through with no validation, so a negative Id or a Nothing
    ''' string replaces the default exactly as given.
    ''' </summary>
    Public Property QuickBooksId() As Int32
        Get
            Return proQuickBooksId
        End Get
        Set(ByVal value As Int32)
            proQuickBooksId = value
        End Set
    End Property

    Public Property QuickBooksVersion() As String
        Get
            Return proQuickBooksVersion
        End Get
        Set(ByVal value As String)
            proQuickBooksVersion = value
        End Set
    End Property

    Public Property QuickBooksExe() As String
        Get
            Return proQuickBooksExe
        End Get
        Set(ByVal value As String)
            proQuickBooksExe = value
        End Set
    End Property


End Class
