''' <summary>
''' Loads purchase rows from the database reached through the "eFAACTSupport" connection name into a
''' dictionary keyed by "CustomerID:ProductID:EID". Each value is a clstblCustomerPurchases_row
''' filled column by column. The constructor that takes a statement runs it, or a select of the
''' whole table when the statement is empty, and closes reader and connection whatever happens.
''' Errors are not thrown to the caller but stored in the Exception field, so callers check it after
''' construction. The two read-only properties then scan the keys for the first purchase whose
''' ProductID is 1, 2 or 5.
''' </summary>
Public Class clstblCustomerPurchases
    Inherits System.Collections.Generic.Dictionary(Of String, clstblCustomerPurchases_row)
    ''' <summary>
    ''' Holds the error that stopped loading. Rows added before that error stay in the dictionary.
    ''' </summary>
    Public Exception As Exception


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Stmt must return columns with exactly the names read below. A missing column makes
    ''' GetOrdinal fail and ends the load.
    ''' </summary>
    Public Sub New(ByVal Stmt As String)
        Dim Connection As SqlClient.SqlConnection = Nothing
        Dim DataReader As SqlClient.SqlDataReader = Nothing


        Try
            Connection = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            ' A connection that did not open is turned into an error here and passed to the Catch
            ' below, which stores it in Exception.
            If Connection.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            Else
                Dim Command = Connection.CreateCommand
                Command.CommandTimeout = 120

                ' An empty Stmt selects the whole table. A Nothing Stmt fails on .Length, and that
                ' error lands in Exception.
                If Stmt.Length = 0 Then
                    Command.CommandText = "SELECT * FROM tblCustomerPurchases"
                Else
                    Command.CommandText = Stmt
                End If
                Command.CommandType = CommandType.Text


                DataReader = Command.ExecuteReader

                Command = Nothing
                If DataReader.HasRows = True Then
                    Do While DataReader.Read = True
                        Dim _clstblCustomerPurchases_row As New clstblCustomerPurchases_row
                        With _clstblCustomerPurchases_row
                            ' CustomerID, ProductID, EID and AdditionalParticipant are read with
                            ' no null check, so a NULL in any of them raises a cast error. The
                            ' other columns keep the row's defaults (-1, 1/1/1990 or an empty
                            ' string) when NULL.
                            .CustomerID = DataReader.Item(DataReader.GetOrdinal("CustomerID"))
                            .ProductID = DataReader.Item(DataReader.GetOrdinal("ProductID"))
                            .EID = DataReader.Item(DataReader.GetOrdinal("EID"))
                            If DataReader.IsDBNull(DataReader.GetOrdinal("PurchaseDate")) = False Then
                                .PurchaseDate = DataReader.Item(DataReader.GetOrdinal("PurchaseDate"))
                            End If
                            If DataReader.IsDBNull(DataReader.GetOrdinal("MaintPaidDate")) = False Then
                                .MaintPaidDate = DataReader.Item(DataReader.GetOrdinal("MaintPaidDate"))
                            End If
                            If DataReader.IsDBNull(DataReader.GetOrdinal("MaintPaidThruDate")) = False Then
                                .MaintPaidThruDate = DataReader.Item(DataReader.GetOrdinal("MaintPaidThruDate"))
                            End If
                            If DataReader.IsDBNull(DataReader.GetOrdinal("Licenses")) = False Then
                                .Licenses = DataReader.Item(DataReader.GetOrdinal("Licenses"))
                            End If
                            If DataReader.IsDBNull(DataReader.GetOrdinal("TrialExpirationDate")) = False Then
                                .TrialExpirationDate = DataReader.Item(DataReader.GetOrdinal("TrialExpirationDate"))
                            End If
                            If DataReader.IsDBNull(DataReader.GetOrdinal("LicensingAcceptedDate")) = False Then
                                .LicensingAcceptedDate = DataReader.Item(DataReader.GetOrdinal("LicensingAcceptedDate"))
                            End If
                            If DataReader.IsDBNull(DataReader.GetOrdinal("LicensingAcceptedBy")) = False Then
                                .LicensingAcceptedBy = DataReader.Item(DataReader.GetOrdinal("LicensingAcceptedBy"))
                            End If
                            If DataReader.IsDBNull(DataReader.GetOrdinal("CouponCode")) = False Then
                                .CouponCode = DataReader.Item(DataReader.GetOrdinal("CouponCode"))
                            End If
                            If DataReader.IsDBNull(DataReader.GetOrdinal("OrderNumber")) = False Then
                                .OrderNumber = DataReader.Item(DataReader.GetOrdinal("OrderNumber"))
                            End If
                            If DataReader.IsDBNull(DataReader.GetOrdinal("Quantity")) = False Then
                                .Quantity = DataReader.Item(DataReader.GetOrdinal("Quantity"))
                            End If
                            .AdditionalParticipant = DataReader.Item(DataReader.GetOrdinal("AdditionalParticipant"))
                        End With
                        ' The key joins the three ids with colons: customer 42, product 2 and EID
                        ' 7 give "42:2:7". A second record with the same three ids makes Add
                        ' throw, which stops the load at that record.
                        Me.Add(_clstblCustomerPurchases_row.CustomerID.ToString + ":" + _clstblCustomerPurchases_row.ProductID.ToString + ":" + _clstblCustomerPurchases_row.EID.ToString, _clstblCustomerPurchases_row)
                    Loop
                End If
            End If
        Catch ex As Exception
            Me.Exception = ex
        Finally
            Try
                ' DataReader is still Nothing if the failure came before ExecuteReader. The inner
                ' Try swallows that error so the connection below is still closed.
                DataReader.Close()
            Catch ex As Exception
            End Try

            Try
                Connection.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Splits each key at the colons and returns the middle part of the first key met that is 1, 2
    ''' or 5; "42:2:7" gives 2. With no such key, or an empty dictionary, it returns -1.
    ''' </summary>
    Public ReadOnly Property eFAACTProductID() As Integer
        Get
            Dim result As Integer = -1

            For Each item As String In Me.Keys
                Dim values = item.Split(":")
                If CInt(values(1)) = 1 Or CInt(values(1)) = 2 Or CInt(values(1)) = 5 Then
                    result = CInt(values(1))
                    Exit For
                End If
            Next

            Return result
        End Get
    End Property

    ''' <summary>
    ''' Same scan as eFAACTProductID, but it returns the whole key, such as "42:2:7", or an empty
    ''' string when none matches.
    ''' </summary>
    Public ReadOnly Property eFAACTPurchaseRecordKey() As String
        Get
            Dim result As String = String.Empty

            For Each item As String In Me.Keys
                Dim values = item.Split(":")
                If CInt(values(1)) = 1 Or CInt(values(1)) = 2 Or CInt(values(1)) = 5 Then
                    result = item
                    Exit For
                End If
            Next

            Return result
        End Get

    End Property
End Class
