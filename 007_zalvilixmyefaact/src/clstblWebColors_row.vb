' Holds one web color with its name, red, green and blue values and hex text. The parameterless
' constructor leaves defaults for the owning dictionary to fill. The Id constructor loads the
' color through the efs_GETtblWebColors stored procedure and stores any failure in the Exception
' field instead of throwing.
Imports System.Data.SqlClient
Public Class clstblWebColors_row
    Public Exception As Exception = Nothing

    Private proId As Integer = -1
    Private proColor As String = String.Empty
    Private proRed As Integer = -1
    Private proGreen As Integer = -1
    Private proBlue As Integer = -1
    Private proHex As String = String.Empty

    Public Sub New()

    End Sub

    ''' <summary>
    ''' When no row matches Id, every field keeps its default, so an Id of -1 afterwards shows that
    ''' no row was loaded. No CommandTimeout is set, so the SqlCommand default of 30 seconds
    ''' applies.
    ''' </summary>
    Public Sub New(Id As Integer)
        Exception = Nothing

        Dim SQLDBConn As SqlConnection = Nothing
        Dim Reader As SqlDataReader = Nothing

        Try
            SQLDBConn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If SQLDBConn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If
            With SQLDBConn.CreateCommand
                Dim Prm As New SqlParameter
                Prm.ParameterName = "Id"
                Prm.SqlDbType = SqlDbType.Int
                Prm.SqlValue = Id
                .Parameters.Add(Prm)

                .CommandText = "efs_GETtblWebColors"
                .CommandType = CommandType.StoredProcedure
                Reader = .ExecuteReader
            End With

            If Reader.HasRows Then
                ' Only the first returned row is read; any further rows are ignored.
                Reader.Read()

                ' Values are converted without NULL checks, so a NULL column fails here. The error
                ' goes to Exception, and any fields assigned before it keep their loaded values.
                proId = Reader.Item(Reader.GetOrdinal("Id"))
                proColor = Reader.Item(Reader.GetOrdinal("Color"))
                proRed = Reader.Item(Reader.GetOrdinal("R"))
                proBlue = Reader.Item(Reader.GetOrdinal("B"))
                proGreen = Reader.Item(Reader.GetOrdinal("G"))
                proHex = Reader.Item(Reader.GetOrdinal("Hex"))

            End If
        Catch ex As Exception
            Exception = ex
        Finally
            ' Reader or SQLDBConn is Nothing when an earlier step failed, so each close is wrapped
            ' to swallow that error.
            Try
                Reader.Close()
            Catch ex As Exception
            End Try
            Try
                SQLDBConn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    Public Property Id As Integer
        Get
            Return proId
        End Get
        Set(value As Integer)
            proId = value
        End Set
    End Property

    Public Property Color As String
        Get
            Return proColor
        End Get
        Set(value As String)
            proColor = value
        End Set
    End Property

    Public Property Red As Integer
        Get
            Return proRed
        End Get
        Set(value As Integer)
            proRed = value
        End Set
    End Property

    Public Property Green As Integer
        Get
            Return proGreen
        End Get
        Set(value As Integer)
            proGreen = value
        End Set
    End Property

    Public Property Blue As Integer
        Get
            Return proBlue
        End Get
        Set(value As Integer)
            proBlue = value
        End Set
    End Property

    Public Property Hex As String
        Get
            Return proHex
        End Get
        Set(value As String)
            proHex = value
        End Set
    End Property

End Class
