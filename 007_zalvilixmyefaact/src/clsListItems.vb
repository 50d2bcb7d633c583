' Builds a dictionary of text and value pairs for one customer field, used as a choice list. The
' constructor picks a fixed SQL query based on field_name, runs it against the support database,
' and adds one clsListItem per row, keyed by its Value text. Failures, including an unsupported
' field name, are caught and stored in Exception, which leaves the dictionary empty or partly
' filled.
Imports zalvilix.sql

Public Class clsListItems
    Inherits Dictionary(Of String, clsListItem)
    Public Exception As Exception = Nothing
    Public Sub New(field_name As String)
        Dim oSQLConnection As SqlClient.SqlConnection = Nothing
        Dim oSQLDataReader As SqlClient.SqlDataReader = Nothing
        Try
            oSQLConnection = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If oSQLConnection.State <> ConnectionState.Open Then
                Throw New Exception("Can't connect to database...")
            End If
            Dim oSQLCommand As SqlClient.SqlCommand = oSQLConnection.CreateCommand
            oSQLCommand.CommandTimeout = 120
            ' Only the names listed in these cases are accepted. As a result, field_name is placed
            ' into SQL text only when it is one of the five column names in the third case.
            Select Case field_name
                Case "CustomerID"
                    oSQLCommand.CommandText = _
                        "SELECT CustomerID as Text, CustomerID as Value FROM tblCustomer " & _
                        " WHERE (CustomerID <> 332) " & _
                        "ORDER BY CustomerID"

                ' Keyed by CustomerID, so two customers with the same Name still get separate
                ' entries.
                Case "Name"
                    oSQLCommand.CommandText = _
                        "SELECT Name as Text, CustomerID as Value FROM tblCustomer " & _
                        " WHERE (CustomerID <> 332) " & _
                        "ORDER BY Name"
                ' Text and Value come from the same column here, and DISTINCT keeps the keys
                ' unique. A NULL value would make CStr throw and end the load.
                Case "Address1", "City", "State", "Zipcode", "Referral"
                    oSQLCommand.CommandText = _
                        "SELECT DISTINCT " & field_name & " as Text, " & field_name & " as Value FROM tblCustomer " & _
                        "ORDER BY " & field_name
                Case "HostProviderID"
                    oSQLCommand.CommandText = _
                        "SELECT Name as Text, CustomerID as Value FROM tblCustomer " & _
                        "WHERE (IsHostProvider = 1) AND (CustomerID <> 332) " & _
                        "ORDER BY Name"
                Case "ServiceProviderID"
                    oSQLCommand.CommandText = _
                        "SELECT Name as Text, CustomerID as Value FROM tblCustomer " & _
                        "WHERE (IsServiceProvider = 1) AND (CustomerID <> 332) " & _
                        "ORDER BY Name"
                Case "AffiliateID"
                    oSQLCommand.CommandText = _
                        "SELECT Name as Text, CustomerID as Value FROM tblCustomer " & _
                        "WHERE (IsAffiliate = 1) AND (CustomerID <> 332) " & _
                        "ORDER BY Name"
                Case "AdvisorID"
                    oSQLCommand.CommandText = _
                        "SELECT Name as Text, CustomerID as Value FROM tblCustomer " & _
                        "WHERE (IsAdvisor = 1) AND (CustomerID <> 332) " & _
                        "ORDER BY Name"
                ' Unlike the provider lists above, this query does not exclude CustomerID 332.
                Case "IsDeveloper"
                    oSQLCommand.CommandText = _
                        "SELECT Name as Text, CustomerID as Value FROM tblCustomer " & _
                        "WHERE (IsDeveloper = 1) " & _
                        "ORDER BY Name"
                Case Else
                    Throw New Exception("Can not return list for field name " & field_name & "...")
            End Select
            oSQLCommand.CommandType = CommandType.Text
            oSQLDataReader = oSQLCommand.ExecuteReader()
            oSQLCommand = Nothing
            Dim oListItem As clsListItem = Nothing
            Do While oSQLDataReader.Read()
                oListItem = New clsListItem(CStr(oSQLDataReader(oSQLDataReader.GetOrdinal("Text"))), CStr(oSQLDataReader(oSQLDataReader.GetOrdinal("Value"))))
                ' The key is the Value text, so a repeated value makes Add throw and stops the
                ' load at that row.
                Add(oListItem.Value, oListItem)
            Loop
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                oSQLDataReader.Close()
            Catch ex As Exception
            End Try
            Try
                oSQLConnection.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub
End Class
