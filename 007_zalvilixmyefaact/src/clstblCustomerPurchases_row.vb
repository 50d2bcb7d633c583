''' <summary>
''' Holds one purchase record and writes it back through stored procedures. Insert, Update and
''' Delete each open their own connection, build typed parameters from the private fields and close
''' the connection in a Finally block. Unset values are marked by sentinels: -1 for numbers,
''' 1/1/1990 for dates and an empty string for the coupon. For the optional columns, Insert and
''' Update turn those sentinels into database NULLs, matching the loader, which leaves the sentinels
''' in place when a column is NULL. No method throws to its caller; failures are stored in the
''' Exception field, and three string methods render the fields.
''' </summary>
Public Class clstblCustomerPurchases_row
    ''' <summary>
    ''' Receives the error from a failed connection attempt or a failed Insert, Update or Delete.
    ''' Callers must check it after each call because none of these methods throw.
    ''' </summary>
    Public Exception As Exception
    ''' <summary>
    ''' -1 means "unset" for the numeric fields. Insert and Update send NULL for Licenses,
    ''' OrderNumber and Quantity while they hold -1, and Update does the same for
    ''' LicensingAcceptedBy. CustomerID, ProductID and EID are sent exactly as stored.
    ''' </summary>
    Private proCustomerID As Int32 = -1
    Private proProductID As Int32 = -1
    ''' <summary>
    ''' 1/1/1990 marks an unset date. The writers compare only the date part, so any time on that
    ''' day, such as 1/1/1990 14:30, is sent as NULL for the optional dates. PurchaseDate is sent as
    ''' stored, sentinel included.
    ''' </summary>
    Private proPurchaseDate As DateTime = #1/1/1990#
    Private proMaintPaidDate As DateTime = #1/1/1990#
    Private proMaintPaidThruDate As DateTime = #1/1/1990#
    Private proLicenses As Int32 = -1
    Private proTrialExpirationDate As DateTime = #1/1/1990#
    Private proLicensingAcceptedDate As DateTime = #1/1/1990#
    Private proLicensingAcceptedBy As Int32 = -1
    ''' <summary>
    ''' An empty coupon is written as NULL by Insert and Update.
    ''' </summary>
    Private proCouponCode As String = String.Empty
    ''' <summary>
    ''' Insert replaces this with the value the insert procedure returns.
    ''' </summary>
    Private proEID As Int32 = -1
    Private proOrderNumber As Int32 = -1
    Private proQuantity As Int32 = -1
    ''' <summary>
    ''' Defaults to 0, not -1, and is always sent as it is, never as NULL.
    ''' </summary>
    Private proAdditionalParticipant As Int32 = 0

    Public Property OrderNumber() As Int32
        Get
            Return Me.proOrderNumber
        End Get
        Set(ByVal value As Int32)
            Me.proOrderNumber = value
        End Set
    End Property

    Public Property Quantity() As Int32
        Get
            Return Me.proQuantity
        End Get
        Set(ByVal value As Int32)
            Me.proQuantity = value
        End Set
    End Property

    Public Property CouponCode() As String
        Get
            Return Me.proCouponCode
        End Get
        Set(ByVal value As String)
            Me.proCouponCode = value
        End Set
    End Property

    Public Property EID() As Int32
        Get
            Return Me.proEID
        End Get
        Set(ByVal value As Int32)
            Me.proEID = value
        End Set
    End Property


    Public Property LicensingAcceptedDate() As DateTime
        Get
            Return Me.proLicensingAcceptedDate
        End Get
        Set(ByVal value As DateTime)
            Me.proLicensingAcceptedDate = value
        End Set
    End Property

    Public Property LicensingAcceptedBy() As Int32
        Get
            Return Me.proLicensingAcceptedBy
        End Get
        Set(ByVal value As Int32)
            Me.proLicensingAcceptedBy = value
        End Set
    End Property

    Public Property CustomerID() As Int32
        Get
            Return Me.proCustomerID
        End Get
        Set(ByVal value As Int32)
            Me.proCustomerID = value
        End Set
    End Property

    Public Property ProductID() As Int32
        Get
            Return Me.proProductID
        End Get
        Set(ByVal value As Int32)
            Me.proProductID = value
        End Set
    End Property

    Public Overloads Property PurchaseDate() As DateTime
        Get
            Return Me.proPurchaseDate
        End Get
        Set(ByVal value As DateTime)
            Me.proPurchaseDate = value
        End Set
    End Property

    Public Overloads Property MaintPaidDate() As DateTime
        Get
            Return Me.proMaintPaidDate
        End Get

        Set(ByVal Value As DateTime)
            Me.proMaintPaidDate = Value
        End Set
    End Property

    Public Overloads Property MaintPaidThruDate() As DateTime
        Get
            Return Me.proMaintPaidThruDate
        End Get
        Set(ByVal value As DateTime)
            Me.proMaintPaidThruDate = value
        End Set
    End Property

    Public Property Licenses() As Int32
        Get
            Return Me.proLicenses
        End Get
        Set(ByVal Value As Int32)
            Me.proLicenses = Value
        End Set
    End Property

    Public Overloads Property TrialExpirationDate() As DateTime
        Get
            Return Me.proTrialExpirationDate
        End Get
        Set(ByVal Value As DateTime)
            Me.proTrialExpirationDate = Value
        End Set
    End Property

    Public Property AdditionalParticipant() As Int32
        Get
            Return Me.proAdditionalParticipant
        End Get
        Set(ByVal Value As Int32)
            Me.proAdditionalParticipant = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds this record through efs_INStblCustomerPurchases and takes the first column of the first
    ''' returned row as the new EID, overwriting whatever EID held. The licensing-acceptance fields
    ''' are not among the parameters sent. For ProductID 7, a second procedure, efs_UPDPaidThruDate,
    ''' then runs on the same connection with only CustomerID.
    ''' </summary>
    Public Sub Insert()
        Dim connection As SqlClient.SqlConnection = Nothing
        Dim command As SqlClient.SqlCommand = Nothing
        Dim parameter As SqlClient.SqlParameter = Nothing

        Dim dataReader As SqlClient.SqlDataReader = Nothing

        Try
            connection = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)

            ' An unopened connection is turned into an error that the Catch below stores in
            ' Exception. If the helper returned Nothing, reading State fails and lands there too.
            If connection.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            Else
                command = connection.CreateCommand

                parameter = New SqlClient.SqlParameter
                parameter.ParameterName = "CustomerID"
                parameter.SqlDbType = SqlDbType.Int
                ' CustomerID, ProductID, PurchaseDate and EID have no NULL mapping; their current
                ' values go to the procedure even when they are still the defaults.
                parameter.SqlValue = Me.proCustomerID
                command.Parameters.Add(parameter)

                parameter = New SqlClient.SqlParameter
                parameter.ParameterName = "ProductID"
                parameter.SqlDbType = SqlDbType.Int
                parameter.SqlValue = Me.proProductID
                command.Parameters.Add(parameter)

                parameter = New SqlClient.SqlParameter
                parameter.ParameterName = "PurchaseDate"
                parameter.SqlDbType = SqlDbType.DateTime
                parameter.SqlValue = Me.proPurchaseDate
                command.Parameters.Add(parameter)

                parameter = New SqlClient.SqlParameter
                With parameter
                    .ParameterName = "MaintPaidDate"
                    .SqlDbType = SqlDbType.DateTime
                    ' A MaintPaidDate left at the default 1/1/1990 goes as NULL, while 3/15/2020
                    ' is sent as it is.
                    If Me.proMaintPaidDate.Date = #1/1/1990#.Date Then
                        .SqlValue = DBNull.Value
                    Else
                        .SqlValue = Me.proMaintPaidDate
                    End If
                End With
                command.Parameters.Add(parameter)

                parameter = New SqlClient.SqlParameter
                With parameter
                    .ParameterName = "MaintPaidThruDate"
                    .SqlDbType = SqlDbType.DateTime
                    If Me.proMaintPaidThruDate.Date = #1/1/1990#.Date Then
                        .SqlValue = DBNull.Value
                    Else
                        .SqlValue = Me.proMaintPaidThruDate
                    End If
                End With
                command.Parameters.Add(parameter)

                parameter = New SqlClient.SqlParameter
                With parameter
                    .ParameterName = "Licenses"
                    .SqlDbType = SqlDbType.Int
                    ' Only -1 becomes NULL; a Licenses value of 0 is a real value and is sent.
                    If Me.proLicenses = -1 Then
                        .SqlValue = DBNull.Value
                    Else
                        .SqlValue = Me.proLicenses
                    End If
                End With
                command.Parameters.Add(parameter)

                parameter = New SqlClient.SqlParameter
                With parameter
                    .ParameterName = "TrialExpirationDate"
                    .SqlDbType = SqlDbType.DateTime
                    If Me.proTrialExpirationDate.Date = #1/1/1990#.Date Then
                        .SqlValue = DBNull.Value
                    Else
                        .SqlValue = Me.proTrialExpirationDate
                    End If
                End With
                command.Parameters.Add(parameter)


                parameter = New SqlClient.SqlParameter
                parameter.ParameterName = "EID"
                parameter.SqlDbType = SqlDbType.Int
                parameter.SqlValue = Me.proEID
                command.Parameters.Add(parameter)

                parameter = New SqlClient.SqlParameter
                With parameter
                    .ParameterName = "CouponCode"
                    .SqlDbType = SqlDbType.VarChar
                    ' A Nothing coupon makes .Length fail. The insert is then never executed, and
                    ' the error is left in Exception.
                    If Me.proCouponCode.Length = 0 Then
                        .SqlValue = DBNull.Value
                    Else
                        .SqlValue = Me.proCouponCode
                    End If
                End With
                command.Parameters.Add(parameter)

                parameter = New SqlClient.SqlParameter
                With parameter
                    .ParameterName = "OrderNumber"
                    .SqlDbType = SqlDbType.Int
                    If Me.proOrderNumber = -1 Then
                        .SqlValue = DBNull.Value
                    Else
                        .SqlValue = Me.proOrderNumber
                    End If
                End With
                command.Parameters.Add(parameter)

                parameter = New SqlClient.SqlParameter
                With parameter
                    .ParameterName = "Quantity"
                    .SqlDbType = SqlDbType.Int
                    If Me.proQuantity = -1 Then
                        .SqlValue = DBNull.Value
                    Else
                        .SqlValue = Me.proQuantity
                    End If
                End With
                command.Parameters.Add(parameter)

                parameter = New SqlClient.SqlParameter
                parameter.ParameterName = "AdditionalParticipant"
                parameter.SqlDbType = SqlDbType.Int
                parameter.SqlValue = Me.proAdditionalParticipant
                command.Parameters.Add(parameter)

                ' The 120-second timeout applies to this command. The ProductID 7 follow-up sets
                ' it again.
                command.CommandTimeout = 120
                command.CommandText = "efs_INStblCustomerPurchases"
                command.CommandType = CommandType.StoredProcedure
                ' The procedure is expected to return a row. Read's result is not checked, so
                ' without a row dataReader(0) fails, and the error goes to Exception after the
                ' procedure has already run.
                dataReader = command.ExecuteReader
                dataReader.Read()
                Me.proEID = dataReader(0)
                ' The reader must be closed before the same connection runs the second command
                ' below. The Finally closes it again, which does nothing on a closed reader.
                dataReader.Close()


                ' Parameters are cleared and rebuilt because efs_UPDPaidThruDate receives only
                ' CustomerID. The same command object and connection are reused.
                If Me.proProductID = 7 Then
                    parameter = New SqlClient.SqlParameter
                    parameter.ParameterName = "CustomerID"
                    parameter.SqlDbType = SqlDbType.Int
                    parameter.SqlValue = Me.proCustomerID

                    With command
                        .Parameters.Clear()
                        .Parameters.Add(parameter)
                        .CommandTimeout = 120
                        .CommandText = "efs_UPDPaidThruDate"
                        .CommandType = CommandType.StoredProcedure
                        .ExecuteNonQuery()
                    End With
                End If
            End If
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                ' dataReader is Nothing when the failure came before ExecuteReader. The empty
                ' Catch swallows that so the connection is still closed.
                dataReader.Close()
            Catch ex As Exception
            End Try
            Try
                connection.Close()
            Catch ex As Exception
            End Try

        End Try

    End Sub


    ''' <summary>
    ''' Writes every field back through efs_UPDtblCustomerPurchases with ExecuteNonQuery. Unlike
    ''' Insert, it also sends LicensingAcceptedDate and LicensingAcceptedBy. Nothing is read back,
    ''' so EID keeps its current value. The sentinel-to-NULL rules are the same as in Insert.
    ''' </summary>
    Public Sub Update()
        Dim connection As SqlClient.SqlConnection = Nothing
        Dim parameter As New SqlClient.SqlParameter

        Try
            connection = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)

            ' Same connection-failure path as Insert: the error is thrown to the Catch below and
            ' kept in Exception.
            If connection.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            Else
                ' The command is used only through this With block and is not kept after it.
                With connection.CreateCommand
                    parameter = New SqlClient.SqlParameter
                    parameter.ParameterName = "CustomerID"
                    parameter.SqlDbType = SqlDbType.Int
                    parameter.SqlValue = Me.proCustomerID
                    .Parameters.Add(parameter)

                    parameter = New SqlClient.SqlParameter
                    parameter.ParameterName = "ProductID"
                    parameter.SqlDbType = SqlDbType.Int
                    parameter.SqlValue = Me.proProductID
                    .Parameters.Add(parameter)

                    parameter = New SqlClient.SqlParameter
                    parameter.ParameterName = "PurchaseDate"
                    parameter.SqlDbType = SqlDbType.DateTime
                    parameter.SqlValue = Me.proPurchaseDate
                    .Parameters.Add(parameter)

                    parameter = New SqlClient.SqlParameter
                    With parameter
                        .ParameterName = "MaintPaidDate"
                        .SqlDbType = SqlDbType.DateTime
                        If Me.proMaintPaidDate.Date = #1/1/1990#.Date Then
                            .SqlValue = DBNull.Value
                        Else
                            .SqlValue = Me.proMaintPaidDate
                        End If
                    End With
                    .Parameters.Add(parameter)

                    parameter = New SqlClient.SqlParameter
                    With parameter
                        .ParameterName = "MaintPaidThruDate"
                        .SqlDbType = SqlDbType.DateTime
                        If Me.proMaintPaidThruDate.Date = #1/1/1990#.Date Then
                            .SqlValue = DBNull.Value
                        Else
                            .SqlValue = Me.proMaintPaidThruDate
                        End If
                    End With
                    .Parameters.Add(parameter)

                    parameter = New SqlClient.SqlParameter
                    With parameter
                        .ParameterName = "Licenses"
                        .SqlDbType = SqlDbType.Int
                        If Me.proLicenses = -1 Then
                            .SqlValue = DBNull.Value
                        Else
                            .SqlValue = Me.proLicenses
                        End If
                    End With
                    .Parameters.Add(parameter)

                    parameter = New SqlClient.SqlParameter
                    With parameter
                        .ParameterName = "TrialExpirationDate"
                        .SqlDbType = SqlDbType.DateTime
                        If Me.proTrialExpirationDate.Date = #1/1/1990#.Date Then
                            .SqlValue = DBNull.Value
                        Else
                            .SqlValue = Me.proTrialExpirationDate
                        End If
                    End With
                    .Parameters.Add(parameter)

                    parameter = New SqlClient.SqlParameter
                    With parameter
                        .ParameterName = "LicensingAcceptedDate"
                        .SqlDbType = SqlDbType.DateTime
                        ' LicensingAcceptedDate follows the same date-only 1/1/1990 rule as the
                        ' other optional dates.
                        If Me.proLicensingAcceptedDate.Date = #1/1/1990#.Date Then
                            .SqlValue = DBNull.Value
                        Else
                            .SqlValue = Me.proLicensingAcceptedDate
                        End If
                    End With
                    .Parameters.Add(parameter)

                    parameter = New SqlClient.SqlParameter
                    With parameter
                        .ParameterName = "LicensingAcceptedBy"
                        .SqlDbType = SqlDbType.VarChar
                        ' -1 becomes NULL; any other number is passed as the parameter value.
                        If Me.proLicensingAcceptedBy = -1 Then
                            .SqlValue = DBNull.Value
                        Else
                            .SqlValue = Me.proLicensingAcceptedBy
                        End If
                    End With
                    .Parameters.Add(parameter)

                    parameter = New SqlClient.SqlParameter
                    parameter.ParameterName = "EID"
                    parameter.SqlDbType = SqlDbType.Int
                    parameter.SqlValue = Me.proEID
                    .Parameters.Add(parameter)

                    parameter = New SqlClient.SqlParameter
                    With parameter
                        .ParameterName = "CouponCode"
                        .SqlDbType = SqlDbType.VarChar
                        If Me.proCouponCode.Length = 0 Then
                            .SqlValue = DBNull.Value
                        Else
                            .SqlValue = Me.proCouponCode
                        End If
                    End With
                    .Parameters.Add(parameter)

                    parameter = New SqlClient.SqlParameter
                    With parameter
                        .ParameterName = "OrderNumber"
                        .SqlDbType = SqlDbType.Int
                        If Me.proOrderNumber = -1 Then
                            .SqlValue = DBNull.Value
                        Else
                            .SqlValue = Me.proOrderNumber
                        End If
                    End With
                    .Parameters.Add(parameter)

                    parameter = New SqlClient.SqlParameter
                    With parameter
                        .ParameterName = "Quantity"
                        .SqlDbType = SqlDbType.Int
                        If Me.proQuantity = -1 Then
                            .SqlValue = DBNull.Value
                        Else
                            .SqlValue = Me.proQuantity
                        End If
                    End With
                    .Parameters.Add(parameter)

                    parameter = New SqlClient.SqlParameter
                    parameter.ParameterName = "AdditionalParticipant"
                    parameter.SqlDbType = SqlDbType.Int
                    parameter.SqlValue = Me.proAdditionalParticipant
                    .Parameters.Add(parameter)

                    .CommandTimeout = 120
                    .CommandText = "efs_UPDtblCustomerPurchases"
                    .CommandType = CommandType.StoredProcedure
                    ' The affected-row count is discarded, so an update that matches no row leaves
                    ' Exception at Nothing.
                    .ExecuteNonQuery()

                End With
            End If
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                connection.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Sends only CustomerID, ProductID and EID to efs_DELtblCustomerPurchases; no other field is
    ''' passed. As in Update, the affected-row count is not looked at.
    ''' </summary>
    Public Sub Delete()
        Dim connection As SqlClient.SqlConnection = Nothing
        Dim parameter As SqlClient.SqlParameter = Nothing

        Try
            connection = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)

            ' An unopened connection or a Nothing one ends in the Catch below, with the error kept
            ' in Exception and nothing deleted.
            If connection.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            Else
                With connection.CreateCommand
                    parameter = New SqlClient.SqlParameter
                    parameter.ParameterName = "CustomerID"
                    parameter.SqlDbType = SqlDbType.Int
                    parameter.SqlValue = Me.proCustomerID
                    .Parameters.Add(parameter)

                    parameter = New SqlClient.SqlParameter
                    parameter.ParameterName = "ProductID"
                    parameter.SqlDbType = SqlDbType.Int
                    parameter.SqlValue = Me.proProductID
                    .Parameters.Add(parameter)

                    parameter = New SqlClient.SqlParameter
                    parameter.ParameterName = "EID"
                    parameter.SqlDbType = SqlDbType.Int
                    parameter.SqlValue = Me.proEID
                    .Parameters.Add(parameter)

                    .CommandTimeout = 120
                    .CommandText = "efs_DELtblCustomerPurchases"
                    .CommandType = CommandType.StoredProcedure
                    .ExecuteNonQuery()

                End With
            End If
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                connection.Close()
            Catch ex2 As Exception
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Builds a multi-line listing of every field, one "Label : value" line each ending in CRLF,
    ''' with labels padded so the values line up. Sentinels are shown as they are, for example
    ''' "Licenses : -1" and the 1/1/1990 date in the current culture's format.
    ''' </summary>
    Public Function ToString_formated() As String
        Dim result As String = String.Empty

        result += "CustomerID             : " + Me.proCustomerID.ToString + vbCrLf
        result += "ProductID              : " + Me.proProductID.ToString + vbCrLf

        result += "EID                    : " + Me.proEID.ToString + vbCrLf
        result += "CouponCode             : " + Me.proCouponCode + vbCrLf
        result += "OrderNumber            : " + Me.proOrderNumber.ToString + vbCrLf
        result += "Quantity               : " + Me.proQuantity.ToString + vbCrLf

        result += "PurchaseDate           : " + Me.proPurchaseDate.ToString + vbCrLf
        result += "MaintPaidDate          : " + Me.proMaintPaidDate.ToString + vbCrLf
        result += "MaintPaidThruDate      : " + Me.proMaintPaidThruDate.ToString + vbCrLf
        result += "Licenses               : " + Me.proLicenses.ToString + vbCrLf
        result += "TrialExpirationDate    : " + Me.proTrialExpirationDate.ToString + vbCrLf
        result += "LicensingAcceptedDate  : " + Me.proLicensingAcceptedDate.ToString + vbCrLf
        result += "LicensingAcceptedBy    : " + Me.proLicensingAcceptedBy.ToString + vbCrLf
        result += "AdditionalParticipant  : " + Me.proAdditionalParticipant.ToString + vbCrLf

        Return result
    End Function

    ''' <summary>
    ''' Builds one line of "Name,value" pairs separated by semicolons, with none after the last
    ''' pair, such as "CustomerID,42;ProductID,2;EID,7;CouponCode,;...". Dates use the current
    ''' culture's format, and a value containing a comma or semicolon is written unchanged.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim result As String = String.Empty

        result += "CustomerID," + Me.proCustomerID.ToString + ";"
        result += "ProductID," + Me.proProductID.ToString + ";"

        result += "EID," + Me.proEID.ToString + ";"
        result += "CouponCode," + Me.proCouponCode + ";"
        ' & converts the integers to text implicitly, giving the same digits as the ToString calls
        ' on the other lines.
        result += "OrderNumber," & Me.proOrderNumber & ";"
        result += "Quantity," & Me.proQuantity & ";"

        result += "PurchaseDate," + Me.proPurchaseDate.ToString + ";"
        result += "MaintPaidDate," + Me.proMaintPaidDate.ToString + ";"
        result += "MaintPaidThruDate," + Me.proMaintPaidThruDate.ToString + ";"
        result += "Licenses," + Me.proLicenses.ToString + ";"
        result += "TrialExpirationDate," + Me.proTrialExpirationDate.ToString + ";"
        result += "LicensingAcceptedDate," + Me.proLicensingAcceptedDate.ToString + ";"
        result += "LicensingAcceptedBy," + Me.proLicensingAcceptedBy.ToString + ";"
        result += "AdditionalParticipant," + Me.proAdditionalParticipant.ToString

        Return result
    End Function
    ''' <summary>
    ''' Lists only six fields: CustomerID, ProductID, CouponCode, PurchaseDate, OrderNumber and
    ''' Quantity. The form is "Label : value" with CRLF, as in ToString_formated.
    ''' </summary>
    Public Function ToString_formated_min() As String
        Dim result As String = String.Empty

        result += "CustomerID           : " + Me.proCustomerID.ToString + vbCrLf
        result += "ProductID            : " + Me.proProductID.ToString + vbCrLf
        result += "CouponCode           : " + Me.proCouponCode + vbCrLf
        result += "PurchaseDate         : " + Me.proPurchaseDate.ToString + vbCrLf
        result += "OrderNumber          : " + Me.proOrderNumber.ToString + vbCrLf
        result += "Quantity             : " + Me.proQuantity.ToString + vbCrLf

        Return result
    End Function


End Class
