' Escapes quote characters in a string for embedding in SQL text, and reports failures through the
' ErrorNumber and ErrorDescription properties instead of raising them.
Option Compare Text

Public Class clsSQLHelpers
    Private proErrorNumber As Long
    Private proErrorDescription As String

    Public Property ErrorNumber() As Long
        Get
            Return proErrorNumber
        End Get
        Set(ByVal Value As Long)
            proErrorNumber = Value
        End Set
    End Property

    Public Property ErrorDescription() As String
        Get
            Return proErrorDescription
        End Get
        Set(ByVal Value As String)
            proErrorDescription = Value
        End Set
    End Property

    Public Function fnFixQuotes(ByVal strOriginal As String) As String
        On Error GoTo L0
        proErrorNumber = 0
        proErrorDescription = ""

        Dim strSQuote As String, strDQuote As String
        Dim strNew As String

        strSQuote = "'"
        strDQuote = Chr(34)

        ' Each quote is doubled, so O'Brien becomes O''Brien, and a double quote is doubled the
        ' same way.
        strNew = Replace(strOriginal, strSQuote, strSQuote & strSQuote)
        strNew = Replace(strNew, strDQuote, strDQuote & strDQuote)

        Return strNew

        Exit Function
' Reached only on error, in which case the function returns Nothing and the error fields hold the
' cause.
L0:
        proErrorNumber = Err.Number
        proErrorDescription = Err.Description

    End Function

End Class
