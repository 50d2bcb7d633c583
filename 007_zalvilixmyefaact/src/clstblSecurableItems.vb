' A dictionary of securable items keyed by ItemID, filled in one of two ways. The parameterless
' constructor reads all of tblSecurableItems ordered by ItemDesc, while the ContactID constructor
' reads only that contact's items through efs_GetContactSecurity. UpdateSecurableItems replaces a
' contact's assignments in one transaction and then reloads. WebListSameAsObjectList compares a
' list of IDs with the loaded keys. Errors are stored in the public Exception field instead of
' being thrown.
Imports System.Data
Imports System.Data.SqlClient
Imports SqlParameter = System.Data.SqlClient.SqlParameter
Imports zalvilix.sql
Imports zalvilix.security


Public Class clstblSecurableItems
    Inherits Dictionary(Of Integer, clsSecurableItem)
    Public Exception As System.Exception = Nothing
    ''' <summary>
    ''' Stays -1 unless the ContactID constructor sets it; UpdateSecurableItems and Refresh use
    ''' whatever value it holds.
    ''' </summary>
    Dim proContactID As Integer = -1

    Public Sub New(ContactID)
        Me.proContactID = ContactID
        Refresh()
    End Sub

    Public Sub New()
        Exception = Nothing
        Dim cn As SqlConnection = Nothing
        Dim dr As SqlDataReader = Nothing
        Exception = Nothing
        Try
            cn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If (cn.State <> ConnectionState.Open) Then Throw New Exception("Could not open connection to database...")
            Dim cmd As SqlCommand = cn.CreateCommand
            cmd.CommandTimeout = 120
            cmd.CommandText = "SELECT * FROM tblSecurableItems ORDER BY ItemDesc"
            cmd.CommandType = CommandType.Text
            dr = cmd.ExecuteReader
            While (dr.Read)
                Dim Item = New clsSecurableItem
                ' Columns are read without NULL checks. An error on any row is caught below, and
                ' the dictionary keeps the rows added before it.
                Item.ItemID = dr(dr.GetOrdinal("ItemID"))
                Item.ItemDesc = dr(dr.GetOrdinal("ItemDesc"))
                Item.ItemTypeID = dr(dr.GetOrdinal("ItemTypeID"))
                Add(Item.ItemID, Item)
            End While
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                dr.Close()
            Catch
            End Try
            Try
                cn.Close()
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every tblContactSecurableItems row for proContactID, inserts one row per string in
    ''' SecurablesList, then commits and reloads. An empty list therefore removes all of the
    ''' contact's items.
    ''' </summary>
    Public Sub UpdateSecurableItems(SecurablesList As System.Collections.Specialized.StringCollection)
        Exception = Nothing
        Dim cn As SqlConnection = Nothing
        Dim cmd As SqlCommand = Nothing
        Dim tx As SqlTransaction = Nothing
        Exception = Nothing
        Try
            'Set up connection
            cn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If (cn.State <> ConnectionState.Open) Then Throw New Exception("Could not open connection to database...")
            tx = cn.BeginTransaction
            cmd = cn.CreateCommand
            cmd.CommandTimeout = 120
            cmd.CommandText = "DELETE FROM tblContactSecurableItems WHERE ContactID = " & Me.proContactID
            cmd.CommandType = CommandType.Text
            cmd.Transaction = tx
            cmd.ExecuteNonQuery()
            Dim aSecurable As String
            For Each aSecurable In SecurablesList
                With cmd
                    .CommandTimeout = 120
                    ' The same command object serves every pass, so the previous @ItemID parameter
                    ' is cleared before it is added again.
                    .Parameters.Clear()
                    .CommandText = "INSERT INTO tblContactSecurableItems(ContactID, ItemID) VALUES (" & Me.proContactID & ", @ItemID)"
                    .Parameters.AddWithValue("@ItemID", aSecurable)
                    .CommandType = CommandType.Text
                    .Transaction = tx
                    .ExecuteNonQuery()
                End With
            Next
            tx.Commit()
            ' Runs only after a successful commit. Refresh resets Exception and records its own
            ' error if the reload fails.
            Refresh()
        Catch ex As Exception
            Exception = ex
            ' tx is still Nothing if the failure came before BeginTransaction, hence the inner
            ' Try. On this path the dictionary keeps its contents from before the call.
            Try
                tx.Rollback()
            Catch
            End Try
        Finally
            Try
                cn.Close()
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the counts match and every string, used as an ItemID key, is present.
    ''' For example, the list "2","5" against keys 2 and 5 gives True, and against keys 2 and 6
    ''' gives False. Each string is converted to Integer for ContainsKey, so a non-numeric entry
    ''' raises an exception out of this method.
    ''' </summary>
    Public Function WebListSameAsObjectList(SecurablesList As System.Collections.Specialized.StringCollection) As Boolean
        WebListSameAsObjectList = True
        If (Me.Count = SecurablesList.Count) Then
            Dim aSecurable As String
            For Each aSecurable In SecurablesList
                If Not Me.ContainsKey(aSecurable) Then
                    WebListSameAsObjectList = False
                    Exit For
                End If
            Next
        Else
            WebListSameAsObjectList = False
        End If
    End Function

    Private Sub Refresh()
        Dim cn As SqlConnection = Nothing
        Dim dr As SqlDataReader = Nothing
        Dim p As SqlParameter = Nothing
        Exception = Nothing
        Try
            ' The dictionary is cleared first, so after a failed reload it holds no rows or only
            ' those read before the error.
            Clear()
            cn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If (cn.State <> ConnectionState.Open) Then Throw New Exception("Could not open connection to database...")
            Dim cmd As SqlCommand = cn.CreateCommand
            p = New SqlParameter
            p.ParameterName = "ContactID"
            p.SqlDbType = SqlDbType.Int
            p.SqlValue = proContactID
            cmd.Parameters.Add(p)
            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_GetContactSecurity"
            cmd.CommandType = CommandType.StoredProcedure
            dr = cmd.ExecuteReader
            While (dr.Read)
                Dim Item = New clsSecurableItem
                Item.ItemID = dr(dr.GetOrdinal("ItemID"))
                Item.ItemDesc = dr(dr.GetOrdinal("ItemDesc"))
                Item.ItemTypeID = dr(dr.GetOrdinal("ItemTypeID"))
                Add(Item.ItemID, Item)
            End While
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                dr.Close()
            Catch
            End Try
            Try
                cn.Close()
            Catch
            End Try
        End Try
    End Sub

End Class
