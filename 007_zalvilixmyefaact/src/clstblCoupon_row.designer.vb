Public Class clstblCoupon_row
    Public Exception As System.Exception = Nothing

    Public tblCustomerPurchases As clstblCustomerPurchases
    Public tblContact_row As clstblContact_row

    Private proCouponId As Integer = -1
    Private proCouponCode As String = String.Empty
    Private proContactId As Integer = -1
    Private proStartDate As Date = #1/1/1990#
    Private proEndDate As Date = #1/1/1990#
    Private proCreatedDate As Date = #1/1/1990#
    Private proCreatedBy As Integer = -1
    Private proModifiedDate As Date = #1/1/1990#
    Private proModifiedBy As Integer = -1
    Private proIncludeWebinar As Boolean = False
    Private proWebinarEvents As String = String.Empty

    Private dirtyCouponId As Boolean = False
    Private dirtyCouponCode As Boolean = False
    Private dirtyContactId As Boolean = False
    Private dirtyStartDate As Boolean = False
    Private dirtyEndDate As Boolean = False
    Private dirtyCreatedDate As Boolean = False
    Private dirtyCreatedBy As Boolean = False
    Private dirtyModifiedDate As Boolean = False
    Private dirtyModifiedBy As Boolean = False
    Private dirtyIncludeWebinar As Boolean = False
    Private dirtyWebinarEvents As Boolean = False

    Private proLoadChildObjects As Boolean = True

    Public Sub New(Optional LoadChildObjects As Boolean = True)
        proLoadChildObjects = LoadChildObjects
        '
        '  No key data to load Contact row with...compiler automatically calls New() for MyBase.
        '
    End Sub

    Public Sub New(CouponId As Integer, Optional LoadChildObjects As Boolean = True)
        Exception = Nothing

        Dim cn As System.Data.SqlClient.SqlConnection = Nothing
        Dim rd As System.Data.SqlClient.SqlDataReader = Nothing
    
        proLoadChildObjects = LoadChildObjects

        Try
            cn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)

            If cn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim cmd As System.Data.SqlClient.SqlCommand = cn.CreateCommand
            Dim par As System.Data.SqlClient.SqlParameter

            par = New System.Data.SqlClient.SqlParameter
            par.ParameterName = "CouponId"
            par.SqlDbType = SqlDbType.Int
            par.SqlValue = CouponId
            cmd.Parameters.Add(par)

            cmd.CommandText = "efs_GETtblCoupon"
            cmd.CommandType = CommandType.StoredProcedure

            rd = cmd.ExecuteReader

            If rd.HasRows Then
                rd.Read()

                If Not rd.IsDBNull(rd.GetOrdinal("CouponId")) Then
                    '
                    '  Read the column into the _CouponId_, not the local copy.
                    '
                    proCouponId = rd.Item(rd.GetOrdinal("CouponId"))
                End If

                If Not rd.IsDBNull(rd.GetOrdinal("CouponCode")) Then
                    Me.CouponCode = rd.Item(rd.GetOrdinal("CouponCode"))
                End If
    
                If Not rd.IsDBNull(rd.GetOrdinal("ContactId")) Then
                    Me.ContactId = rd.Item(rd.GetOrdinal("ContactId"))
                End If

                ResetDirty()
    
                If Not rd.IsDBNull(rd.GetOrdinal("StartDate")) Then
                    proStartDate = rd.Item(rd.GetOrdinal("StartDate"))
                End If
    
                If Not rd.IsDBNull(rd.GetOrdinal("EndDate")) Then
                    proEndDate = rd.Item(rd.GetOrdinal("EndDate"))
                End If
    
                If Not rd.IsDBNull(rd.GetOrdinal("CreatedDate")) Then
                    proCreatedDate = rd.Item(rd.GetOrdinal("CreatedDate"))
                End If
    
                If Not rd.IsDBNull(rd.GetOrdinal("CreatedBy")) Then
                    proCreatedBy = rd.Item(rd.GetOrdinal("CreatedBy"))
                End If
    
                If Not rd.IsDBNull(rd.GetOrdinal("ModifiedDate")) Then
                    proModifiedDate = rd.Item(rd.GetOrdinal("ModifiedDate"))
                End If
    
                If Not rd.IsDBNull(rd.GetOrdinal("ModifiedBy")) Then
                    proModifiedBy = rd.Item(rd.GetOrdinal("ModifiedBy"))
                End If
    
                If Not rd.IsDBNull(rd.GetOrdinal("IncludeWebinar")) Then
                    proIncludeWebinar = rd.Item(rd.GetOrdinal("IncludeWebinar"))
                End If
    
                If Not rd.IsDBNull(rd.GetOrdinal("WebinarEvents")) Then
                    proWebinarEvents = rd.Item(rd.GetOrdinal("WebinarEvents"))
                End If
    
            End If

        Catch ex As Exception
            Exception = ex
        Finally
            Try
                rd.Close()
            Catch ex As Exception

            End Try

            Try
                cn.Close()
            Catch ex As Exception

            End Try
        End Try
    End Sub
    Public Sub New(CCode As String, Optional LoadChildObjects As Boolean = True)
        Exception = Nothing

        Dim cn As System.Data.SqlClient.SqlConnection = Nothing
        Dim rd As System.Data.SqlClient.SqlDataReader = Nothing
    
        proLoadChildObjects = LoadChildObjects

        Try
            cn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)

            If cn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim cmd As System.Data.SqlClient.SqlCommand = cn.CreateCommand
            Dim par As System.Data.SqlClient.SqlParameter

            par = New System.Data.SqlClient.SqlParameter
            par.ParameterName = "CouponCode"
            par.SqlDbType = SqlDbType.NVarChar
            par.SqlValue = CCode
            cmd.Parameters.Add(par)

            cmd.CommandText = "efs_GETtblCoupon_1"
            cmd.CommandType = CommandType.StoredProcedure

            rd = cmd.ExecuteReader

            If rd.HasRows Then
                rd.Read()

                If Not rd.IsDBNull(rd.GetOrdinal("CouponId")) Then
                    '
                    '  Read the column into the _CouponId_, not the local copy.
                    '
                    proCouponId = rd.Item(rd.GetOrdinal("CouponId"))
                End If

                If Not rd.IsDBNull(rd.GetOrdinal("CouponCode")) Then
                    Me.CouponCode = rd.Item(rd.GetOrdinal("CouponCode"))
                End If
    
                If Not rd.IsDBNull(rd.GetOrdinal("ContactId")) Then
                    Me.ContactId = rd.Item(rd.GetOrdinal("ContactId"))
                End If

                ResetDirty()
    
                If Not rd.IsDBNull(rd.GetOrdinal("StartDate")) Then
                    proStartDate = rd.Item(rd.GetOrdinal("StartDate"))
                End If
    
                If Not rd.IsDBNull(rd.GetOrdinal("EndDate")) Then
                    proEndDate = rd.Item(rd.GetOrdinal("EndDate"))
                End If
    
                If Not rd.IsDBNull(rd.GetOrdinal("CreatedDate")) Then
                    proCreatedDate = rd.Item(rd.GetOrdinal("CreatedDate"))
                End If
    
                If Not rd.IsDBNull(rd.GetOrdinal("CreatedBy")) Then
                    proCreatedBy = rd.Item(rd.GetOrdinal("CreatedBy"))
                End If
    
                If Not rd.IsDBNull(rd.GetOrdinal("ModifiedDate")) Then
                    proModifiedDate = rd.Item(rd.GetOrdinal("ModifiedDate"))
                End If
    
                If Not rd.IsDBNull(rd.GetOrdinal("ModifiedBy")) Then
                    proModifiedBy = rd.Item(rd.GetOrdinal("ModifiedBy"))
                End If
    
                If Not rd.IsDBNull(rd.GetOrdinal("IncludeWebinar")) Then
                    proIncludeWebinar = rd.Item(rd.GetOrdinal("IncludeWebinar"))
                End If
    
                If Not rd.IsDBNull(rd.GetOrdinal("WebinarEvents")) Then
                    proWebinarEvents = rd.Item(rd.GetOrdinal("WebinarEvents"))
                End If
    
            End If

        Catch ex As Exception
            Exception = ex
        Finally
            Try
                rd.Close()
            Catch ex As Exception

            End Try

            Try
                cn.Close()
            Catch ex As Exception

            End Try
        End Try
    End Sub

    Public Property CouponId As Integer
        Get
            Return proCouponId
        End Get
        Set(value As Integer)
            proCouponId = value

            dirtyCouponId = True
        End Set
    End Property

    Public Property CouponCode As String
        Get
            Return proCouponCode
        End Get
        Set(value As String)
            proCouponCode = value

            dirtyCouponCode = True

            If proLoadChildObjects Then
                tblCustomerPurchases = New clstblCustomerPurchases("SELECT * FROM tblCustomerPurchases WHERE CouponCode = '" & Replace(Me.proCouponCode, "'", "''") & "'")
            End If
        End Set
    End Property

    Public Property ContactId As Integer
        Get
            Return proContactId
        End Get
        Set(value As Integer)
            proContactId = value

            dirtyContactId = True

            If proLoadChildObjects Then
                tblContact_row = New clstblContact_row(proContactId)
                tblContact_row.LoadMyCustomers()
            End If
        End Set
    End Property

    Public Property StartDate As Date
        Get
            Return proStartDate
        End Get
        Set(value As Date)
            proStartDate = value

            dirtyStartDate = True
        End Set
    End Property

    Public Property EndDate As Date
        Get
            Return proEndDate
        End Get
        Set(value As Date)
            proEndDate = value

            dirtyEndDate = True
        End Set
    End Property

    Public Property CreatedDate As Date
        Get
            Return proCreatedDate
        End Get
        Set(value As Date)
            proCreatedDate = value

            dirtyCreatedDate = True
        End Set
    End Property

    Public Property CreatedBy As Integer
        Get
            Return proCreatedBy
        End Get
        Set(value As Integer)
            proCreatedBy = value

            dirtyCreatedBy = True
        End Set
    End Property

    Public Property ModifiedDate As Date
        Get
            Return proModifiedDate
        End Get
        Set(value As Date)
            proModifiedDate = value

            dirtyModifiedDate = True
        End Set
    End Property

    Public Property ModifiedBy As Integer
        Get
            Return proModifiedBy
        End Get
        Set(value As Integer)
            proModifiedBy = value

            dirtyModifiedBy = True
        End Set
    End Property

    Public Property IncludeWebinar As Boolean
        Get
            Return proIncludeWebinar
        End Get
        Set(value As Boolean)
            proIncludeWebinar = value

            dirtyIncludeWebinar = True
        End Set
    End Property

    Public Property WebinarEvents As String
        Get
            Return proWebinarEvents
        End Get
        Set(value As String)
            proWebinarEvents = value

            dirtyWebinarEvents = True
        End Set
    End Property


    Public ReadOnly Property IsDirty As Boolean
        Get
            Return dirtyCouponId Or dirtyCouponCode Or dirtyContactId Or dirtyStartDate Or dirtyEndDate Or dirtyCreatedDate Or dirtyCreatedBy Or dirtyModifiedDate Or dirtyModifiedBy Or dirtyIncludeWebinar Or dirtyWebinarEvents
        End Get
    End Property

    Public Sub ResetDirty()
        dirtyCouponId = False
        dirtyCouponCode = False
        dirtyContactId = False
        dirtyStartDate = False
        dirtyEndDate = False
        dirtyCreatedDate = False
        dirtyCreatedBy = False
        dirtyModifiedDate = False
        dirtyModifiedBy = False
        dirtyIncludeWebinar = False
        dirtyWebinarEvents = False

    End Sub

    Public Sub Insert()
        Exception = Nothing

        Dim cn As System.Data.SqlClient.SqlConnection = Nothing
        Dim rd As System.Data.SqlClient.SqlDataReader = Nothing
        Dim par As System.Data.SqlClient.SqlParameter = Nothing

        Try
            cn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)

            If cn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim cmd As System.Data.SqlClient.SqlCommand = cn.CreateCommand


            par = New System.Data.SqlClient.SqlParameter
            par.ParameterName = "CouponCode"
            par.SqlDbType = SqlDbType.NVarChar
            par.SqlValue = proCouponCode
            cmd.Parameters.Add(par)


            par = New System.Data.SqlClient.SqlParameter
            par.ParameterName = "ContactId"
            par.SqlDbType = SqlDbType.Int
            par.SqlValue = proContactId
            cmd.Parameters.Add(par)


            par = New System.Data.SqlClient.SqlParameter
            par.ParameterName = "StartDate"
            par.SqlDbType = SqlDbType.DateTime
            par.SqlValue = proStartDate
            cmd.Parameters.Add(par)


            par = New System.Data.SqlClient.SqlParameter
            With par
                .ParameterName = "EndDate"
                .SqlDbType = SqlDbType.DateTime
                If proEndDate.Date = #1/1/1990#.Date Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proEndDate
                End If
            End With
            cmd.Parameters.Add(par)


            par = New System.Data.SqlClient.SqlParameter
            par.ParameterName = "CreatedDate"
            par.SqlDbType = SqlDbType.DateTime
            par.SqlValue = proCreatedDate
            cmd.Parameters.Add(par)


            par = New System.Data.SqlClient.SqlParameter
            par.ParameterName = "CreatedBy"
            par.SqlDbType = SqlDbType.Int
            par.SqlValue = proCreatedBy
            cmd.Parameters.Add(par)


            par = New System.Data.SqlClient.SqlParameter
            With par
                .ParameterName = "ModifiedDate"
                .SqlDbType = SqlDbType.DateTime
                If proModifiedDate.Date = #1/1/1990#.Date Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proModifiedDate
                End If
            End With
            cmd.Parameters.Add(par)


            par = New System.Data.SqlClient.SqlParameter
            With par
                .ParameterName = "ModifiedBy"
                .SqlDbType = SqlDbType.Int
                If proModifiedBy = -1 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proModifiedBy
                End If
            End With
            cmd.Parameters.Add(par)


            par = New System.Data.SqlClient.SqlParameter
            par.ParameterName = "IncludeWebinar"
            par.SqlDbType = SqlDbType.Bit
            par.SqlValue = proIncludeWebinar
            cmd.Parameters.Add(par)


            par = New System.Data.SqlClient.SqlParameter
            With par
                .ParameterName = "WebinarEvents"
                .SqlDbType = SqlDbType.NVarChar
                If proWebinarEvents.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proWebinarEvents
                End If
            End With
            cmd.Parameters.Add(par)

            cmd.CommandText = "efs_INStblCoupon"
            cmd.CommandType = CommandType.StoredProcedure

            rd = cmd.ExecuteReader

            rd.Read()

            proCouponId = rd(0) ' There should only ever be one row returned from this query.

        Catch ex As Exception
            Exception = ex
        Finally
            Try
                rd.Close()
            Catch ex As Exception

            End Try

            Try
                cn.Close()
            Catch ex As Exception

            End Try
        End Try
    End Sub

    Public Sub Update()

        Exception = Nothing

        Dim cn As System.Data.SqlClient.SqlConnection = Nothing
        Dim par As System.Data.SqlClient.SqlParameter = Nothing

        Try
            cn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)

            If cn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim cmd As System.Data.SqlClient.SqlCommand = cn.CreateCommand

            par = New System.Data.SqlClient.SqlParameter
            par.ParameterName = "CouponId"
            par.SqlDbType = SqlDbType.Int
            par.SqlValue = proCouponId
            cmd.Parameters.Add(par)


            par = New System.Data.SqlClient.SqlParameter
            par.ParameterName = "CouponCode"
            par.SqlDbType = SqlDbType.NVarChar
            par.SqlValue = proCouponCode
            cmd.Parameters.Add(par)


            par = New System.Data.SqlClient.SqlParameter
            par.ParameterName = "ContactId"
            par.SqlDbType = SqlDbType.Int
            par.SqlValue = proContactId
            cmd.Parameters.Add(par)


            par = New System.Data.SqlClient.SqlParameter
            par.ParameterName = "StartDate"
            par.SqlDbType = SqlDbType.DateTime
            par.SqlValue = proStartDate
            cmd.Parameters.Add(par)


            par = New System.Data.SqlClient.SqlParameter
            With par
                .ParameterName = "EndDate"
                .SqlDbType = SqlDbType.DateTime
                If proEndDate.Date = #1/1/1990#.Date Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proEndDate
                End If
            End With
            cmd.Parameters.Add(par)


            par = New System.Data.SqlClient.SqlParameter
            par.ParameterName = "CreatedDate"
            par.SqlDbType = SqlDbType.DateTime
            par.SqlValue = proCreatedDate
            cmd.Parameters.Add(par)


            par = New System.Data.SqlClient.SqlParameter
            par.ParameterName = "CreatedBy"
            par.SqlDbType = SqlDbType.Int
            par.SqlValue = proCreatedBy
            cmd.Parameters.Add(par)


            par = New System.Data.SqlClient.SqlParameter
            With par
                .ParameterName = "ModifiedDate"
                .SqlDbType = SqlDbType.DateTime
                If proModifiedDate.Date = #1/1/1990#.Date Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proModifiedDate
                End If
            End With
            cmd.Parameters.Add(par)


            par = New System.Data.SqlClient.SqlParameter
            With par
                .ParameterName = "ModifiedBy"
                .SqlDbType = SqlDbType.Int
                If proModifiedBy = -1 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proModifiedBy
                End If
            End With
            cmd.Parameters.Add(par)


            par = New System.Data.SqlClient.SqlParameter
            par.ParameterName = "IncludeWebinar"
            par.SqlDbType = SqlDbType.Bit
            par.SqlValue = proIncludeWebinar
            cmd.Parameters.Add(par)


            par = New System.Data.SqlClient.SqlParameter
            With par
                .ParameterName = "WebinarEvents"
                .SqlDbType = SqlDbType.NVarChar
                If proWebinarEvents.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proWebinarEvents
                End If
            End With
            cmd.Parameters.Add(par)

            cmd.CommandText = "efs_UPDtblCoupon"
            cmd.CommandType = CommandType.StoredProcedure

            cmd.ExecuteNonQuery()

        Catch ex As Exception
            Exception = ex
        Finally
            Try
                cn.Close()
            Catch ex As Exception

            End Try
        End Try
    End Sub

    Public Sub Delete()
        Exception = Nothing

        Dim cn As System.Data.SqlClient.SqlConnection = Nothing
        Dim par As System.Data.SqlClient.SqlParameter = Nothing

        Try
            cn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)

            If cn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim cmd As System.Data.SqlClient.SqlCommand = cn.CreateCommand

            par = New System.Data.SqlClient.SqlParameter
            par.ParameterName = "CouponId"
            par.SqlDbType = SqlDbType.Int
            par.SqlValue = proCouponId
            cmd.Parameters.Add(par)

            cmd.CommandText = "efs_DELtblCoupon"
            cmd.CommandType = CommandType.StoredProcedure

            cmd.ExecuteNonQuery()

        Catch ex As Exception
            Exception = ex
        Finally
            Try
                cn.Close()
            Catch ex As Exception

            End Try
        End Try
    End Sub

    Public Overrides Function ToString() As String
        Return "Coupon Code: " & proCouponCode & vbCrLf & _
               "Start Date: " & proStartDate.ToShortDateString & vbCrLf & _
               "End Date: " & IIf(proEndDate.Date = #1/1/1990#.Date, "", proEndDate.ToShortDateString)
    End Function

End Class
