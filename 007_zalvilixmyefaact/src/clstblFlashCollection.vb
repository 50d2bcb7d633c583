' Holds the name/value items of one collection type for one schedule, keyed by Name. The
' parameterless constructor gives an empty collection. The other constructor runs the
' collection-item procedure with the enum's integer code and the ScheduleId, and builds one
' clstblFlashCollection_row per result row, tagged with the requested type.
Imports zalvilix.sql

Public Class clstblFlashCollection
    Inherits Dictionary(Of String, clstblFlashCollection_row)

    Public Exception As Exception

    Sub New()
        Exception = Nothing
    End Sub
    ''' <summary>
    ''' Any failure, including a repeated Name that makes Dictionary.Add throw, ends loading and is
    ''' stored in Exception; items added before the failure remain in the dictionary.
    ''' </summary>
    Sub New(CollectionType As clstblFlash.FlashCollection, ScheduleId As Integer)
        Exception = Nothing
        Exception = Nothing
        Dim Conn As SqlClient.SqlConnection = Nothing
        Dim SqlReader As SqlClient.SqlDataReader = Nothing
        Dim Param As SqlClient.SqlParameter = Nothing
        Try
            Conn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If Conn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If
            Dim cmd As SqlClient.SqlCommand = Conn.CreateCommand
            Param = New SqlClient.SqlParameter
            Param.ParameterName = "CollectionType"
            Param.SqlDbType = SqlDbType.Int
            ' The enum converts to its integer code, so FlashCollection.Parameter is sent as 2.
            Param.SqlValue = CollectionType
            cmd.Parameters.Add(Param)
            Param = New SqlClient.SqlParameter
            Param.ParameterName = "ScheduleId"
            Param.SqlDbType = SqlDbType.Int
            Param.SqlValue = ScheduleId
            cmd.Parameters.Add(Param)
            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_GETFlashCollectionItem"
            cmd.CommandType = CommandType.StoredProcedure
            SqlReader = cmd.ExecuteReader
            If SqlReader.HasRows = True Then
                Do While SqlReader.Read
                    ' Every row gets the CollectionType that was requested, not a type read from
                    ' the result.
                    Dim clstblFlashCollection_row = New clstblFlashCollection_row(CollectionType)
                    With clstblFlashCollection_row
                        If SqlReader.IsDBNull(SqlReader.GetOrdinal("ScheduleId")) = False Then .ScheduleId = SqlReader.Item(SqlReader.GetOrdinal("ScheduleId"))
                        If SqlReader.IsDBNull(SqlReader.GetOrdinal("Name")) = False Then .Name = SqlReader.Item(SqlReader.GetOrdinal("Name"))
                        If SqlReader.IsDBNull(SqlReader.GetOrdinal("Value")) = False Then .Value = SqlReader.Item(SqlReader.GetOrdinal("Value"))
                    End With
                    Me.Add(clstblFlashCollection_row.Name, clstblFlashCollection_row)
                Loop
            End If
        Catch ex As Exception
            Exception = ex
        Finally
            ' Separate guarded closes let the connection close even when the reader was never
            ' created.
            Try : SqlReader.Close() : Catch : End Try
            Try : Conn.Close() : Catch : End Try
        End Try

    End Sub


End Class
