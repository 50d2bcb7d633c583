''' <summary>
''' Holds one customer-to-QuickBooks link record as five properties backed by fields with defaults
''' of -1, -1, False and empty strings, and can also read and write that record itself. The
''' constructor runs the GET procedure and copies non-NULL columns into the backing fields. Insert
''' sends the object's current values to the INS procedure. Because the collection class creates
''' rows with this constructor, every row it builds also runs the GET procedure once on its own
''' connection before the collection's setters overwrite the fields. As in the collection class,
''' errors are stored in the public Exception field rather than thrown.
''' </summary>
Public Class clstblCustomerQuickBooksInfo_row
    Public Exception As Exception

    ''' <summary>
    ''' A value of -1 stays when no row is read or the column is NULL, so -1 marks an ID that was
    ''' never set from the database.
    ''' </summary>
    Private proQuickBooksId As Integer = -1
    Private proCustomerId As Integer = -1
    Private proUseZalvilixQbLicense As Boolean = False
    Private proQBProductID As String = String.Empty
    Private proQBProductCode As String = String.Empty

    Public Property [CustomerId]() As Integer
        Get
            Return Me.proCustomerId
        End Get
        Set(ByVal value As Integer)
            Me.proCustomerId = value
        End Set
    End Property

    Public Property [QuickBooksId]() As Integer
        Get
            Return Me.proQuickBooksId
        End Get
        Set(ByVal value As Integer)
            Me.proQuickBooksId = value
        End Set
    End Property

    Public Property [UseZalvilixQbLicense]() As Boolean
        Get
            Return Me.proUseZalvilixQbLicense
        End Get
        Set(ByVal value As Boolean)
            Me.proUseZalvilixQbLicense = value
        End Set
    End Property

    Public Property [QBProductID]() As String
        Get
            Return Me.proQBProductID
        End Get
        Set(ByVal value As String)
            Me.proQBProductID = value
        End Set
    End Property

    Public Property [QBProductCode]() As String
        Get
            Return Me.proQBProductCode
        End Get
        Set(ByVal value As String)
            Me.proQBProductCode = value
        End Set
    End Property

    ''' <summary>
    ''' Runs the GET procedure and copies each column into its backing field. Each row read
    ''' overwrites the fields, so with several rows the values of the last row remain. With no rows,
    ''' the defaults remain.
    ''' </summary>
    Public Sub New()

        Me.Exception = Nothing

        Dim SQLClientConnection As SqlClient.SqlConnection = Nothing
        Dim SQLClientDataReader As SqlClient.SqlDataReader = Nothing
        Dim SQLClientParameter As SqlClient.SqlParameter = Nothing

        Try

            SQLClientConnection = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Me.Exception)
            If SQLClientConnection.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If
            Dim SQLClientCommand As SqlClient.SqlCommand = SQLClientConnection.CreateCommand()

            SQLClientParameter = New SqlClient.SqlParameter
            SQLClientParameter.ParameterName = "CustomerId"
            SQLClientParameter.SqlDbType = SqlDbType.Int
            SQLClientParameter.SqlValue = CustomerId
            SQLClientCommand.Parameters.Add(SQLClientParameter)
            SQLClientCommand.CommandTimeout = 120
            SQLClientCommand.CommandText = "efs_GETtblCustomerQuickBooksInfo"
            SQLClientCommand.CommandType = CommandType.StoredProcedure
            SQLClientDataReader = SQLClientCommand.ExecuteReader()

            If SQLClientDataReader.HasRows Then
                While SQLClientDataReader.Read()
                    ' Every column is checked for DBNull here, unlike the collection loader, so a
                    ' NULL leaves that field at its default instead of failing the load.
                    If Not SQLClientDataReader.IsDBNull(SQLClientDataReader.GetOrdinal("CustomerID")) Then Me.proCustomerId = CInt(SQLClientDataReader(SQLClientDataReader.GetOrdinal("CustomerID")))
                    If Not SQLClientDataReader.IsDBNull(SQLClientDataReader.GetOrdinal("QuickBooksId")) Then Me.proQuickBooksId = CInt(SQLClientDataReader(SQLClientDataReader.GetOrdinal("QuickBooksId")))
                    If Not SQLClientDataReader.IsDBNull(SQLClientDataReader.GetOrdinal("QBProductId")) Then Me.proQBProductID = CStr(SQLClientDataReader(SQLClientDataReader.GetOrdinal("QBProductId")))
                    If Not SQLClientDataReader.IsDBNull(SQLClientDataReader.GetOrdinal("QBProductCode")) Then Me.proQBProductCode = CStr(SQLClientDataReader(SQLClientDataReader.GetOrdinal("QBProductCode")))
                    If Not SQLClientDataReader.IsDBNull(SQLClientDataReader.GetOrdinal("UseZalvilixQbLicense")) Then Me.proUseZalvilixQbLicense = CBool(SQLClientDataReader(SQLClientDataReader.GetOrdinal("UseZalvilixQbLicense")))
                End While
            End If
        Catch ex As Exception
            Me.Exception = ex
        Finally
            ' These inner Try blocks swallow the error from closing a reader or connection that
            ' was never assigned, so the error stored by the Catch survives.
            Try : SQLClientDataReader.Close() : Catch ex As Exception : End Try
            Try : SQLClientConnection.Close() : Catch ex As Exception : End Try
        End Try
    End Sub

    ''' <summary>
    ''' Writes this object to the INS procedure. CustomerId comes from the argument, which hides the
    ''' property of the same name; QuickBooksId, UseZalvilixQbLicense, QBProductID and QBProductCode
    ''' come from the object's current property values.
    ''' </summary>
    Public Sub Insert(ByVal CustomerId As Integer)

        Me.Exception = Nothing
        Dim exp As Exception = Nothing
        Dim SQLClientConnection As SqlClient.SqlConnection = Nothing
        Dim SQLClientParameter As SqlClient.SqlParameter = Nothing

        Try

            ' The helper is handed the local exp, not Me.Exception, so a connection that is not
            ' open reaches Exception only through the exception thrown below.
            SQLClientConnection = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", exp)
            If SQLClientConnection.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If
            Dim SQLClientCommand As SqlClient.SqlCommand = SQLClientConnection.CreateCommand()

            SQLClientParameter = New SqlClient.SqlParameter
            SQLClientParameter.ParameterName = "CustomerId"
            SQLClientParameter.SqlDbType = SqlDbType.Int
            SQLClientParameter.SqlValue = CustomerId
            SQLClientCommand.Parameters.Add(SQLClientParameter)

            SQLClientParameter = New SqlClient.SqlParameter
            SQLClientParameter.ParameterName = "QuickBooksId"
            SQLClientParameter.SqlDbType = SqlDbType.Int
            SQLClientParameter.SqlValue = QuickBooksId
            SQLClientCommand.Parameters.Add(SQLClientParameter)

            SQLClientParameter = New SqlClient.SqlParameter
            SQLClientParameter.ParameterName = "UseZalvilixQbLicense"
            SQLClientParameter.SqlDbType = SqlDbType.Bit
            ' UseZalvilixQbLicense is sent as a Bit, and the two product strings that follow are
            ' sent as NVarChar. Their String.Empty defaults apply when nothing has set them.
            SQLClientParameter.SqlValue = UseZalvilixQbLicense
            SQLClientCommand.Parameters.Add(SQLClientParameter)

            SQLClientParameter = New SqlClient.SqlParameter
            SQLClientParameter.ParameterName = "QBProductID"
            SQLClientParameter.SqlDbType = SqlDbType.NVarChar
            SQLClientParameter.SqlValue = QBProductID
            SQLClientCommand.Parameters.Add(SQLClientParameter)

            SQLClientParameter = New SqlClient.SqlParameter
            SQLClientParameter.ParameterName = "QBProductCode"
            SQLClientParameter.SqlDbType = SqlDbType.NVarChar
            SQLClientParameter.SqlValue = QBProductCode
            SQLClientCommand.Parameters.Add(SQLClientParameter)

            SQLClientCommand.CommandTimeout = 120
            SQLClientCommand.CommandText = "efs_INStblCustomerQuickBooksInfo"
            SQLClientCommand.CommandType = CommandType.StoredProcedure
            SQLClientCommand.ExecuteNonQuery()
        Catch ex As Exception
            Me.Exception = ex
        Finally
            Try : SQLClientConnection.Close() : Catch ex As Exception : End Try
        End Try

    End Sub

End Class
