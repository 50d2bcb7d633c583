' Holds one product record and moves it to and from the database through stored procedures. The
' ProductID constructor reads a row, Insert adds one and takes back the new ID, Update rewrites a
' row by ID, and Delete removes one. Each database method opens its own connection and resets the
' public Exception field. On failure it stores the error there instead of throwing, so a caller
' must check Exception after every call. Property setters mark fields dirty, and Insert and Update
' read the ProductDesc flag to decide whether to send that value.
Imports System.Data
Imports System.Data.SqlClient
Imports SqlParameter = System.Data.SqlClient.SqlParameter
Imports zalvilix.sql
Imports zalvilix.security

Public Class clstblProducts_row
    ''' <summary>
    ''' Last error from the constructor or a database method; each of them sets it back to Nothing
    ''' before starting.
    ''' </summary>
    Public Exception As System.Exception = Nothing
    ''' <summary>
    ''' -1 marks an ID not yet loaded or assigned; Insert replaces it with the ID returned by the
    ''' database.
    ''' </summary>
    Dim proProductID As Int32 = -1
    Dim proProductName As String = String.Empty
    Dim proProductDesc As String = String.Empty
    Dim proDefaultPrice As Double = -1
    ''' <summary>
    ''' -1 means no template, and Insert and Update send NULL for templateid in that case. The
    ''' spelling proTemplateId used elsewhere names this same field, since Visual Basic identifiers
    ''' ignore case.
    ''' </summary>
    Dim protemplateid As Int32= -1
    ''' <summary>
    ''' Set by the matching property setters and cleared only by ResetDirty. TemplateId has no flag,
    ''' so setting it alone leaves IsDirty False.
    ''' </summary>
    Dim dirtyProductID As Boolean = False
    Dim dirtyProductName As Boolean = False
    Dim dirtyProductDesc As Boolean = False
    Dim dirtyDefaultPrice As Boolean = False

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Loads a product by ID. If the procedure returns no row, every field keeps its default, so a
    ''' ProductID of -1 afterwards means nothing was found.
    ''' </summary>
    Public Sub New(ProductID As Int32)
        Exception = Nothing
        Dim cn As SqlConnection = Nothing
        Dim dr As SqlDataReader = Nothing
        Try
            cn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            ' Turns a connection that is not open into an exception handled by the Catch below, so
            ' no query runs.
            If (cn.State <> ConnectionState.Open) Then Throw New Exception("Can not connect to the database.")
            Dim cmd As SqlCommand = cn.CreateCommand
            Dim p As SqlParameter = Nothing
            p = New SqlParameter
            p.ParameterName = "ProductID"
            p.SqlDbType = SqlDbType.Int
            p.SqlValue = ProductID
            cmd.Parameters.Add(p)
            cmd.CommandText = "efs_GETtblProducts"
            cmd.CommandType = CommandType.StoredProcedure
            dr = cmd.ExecuteReader
            ' Only the first row is read. A NULL column leaves its field at the default; for
            ' example, a NULL templateid keeps -1, which Insert or Update save as NULL again.
            If (dr.HasRows) Then
                dr.Read()
                ' Values go to the backing fields, not the properties, so loading marks nothing
                ' dirty and IsDirty is False right after construction.
                If Not dr.IsDBNull(dr.GetOrdinal("ProductID")) Then Me.proProductID = dr(dr.GetOrdinal("ProductID"))
                If Not dr.IsDBNull(dr.GetOrdinal("ProductName")) Then Me.proProductName = dr(dr.GetOrdinal("ProductName"))
                If Not dr.IsDBNull(dr.GetOrdinal("ProductDesc")) Then Me.proProductDesc = dr(dr.GetOrdinal("ProductDesc"))
                If Not dr.IsDBNull(dr.GetOrdinal("DefaultPrice")) Then Me.proDefaultPrice = dr(dr.GetOrdinal("DefaultPrice"))
                 If Not dr.IsDBNull(dr.GetOrdinal("templateid")) Then Me.proTemplateId= dr(dr.GetOrdinal("templateid"))
            End If
        Catch ex As Exception
            Exception = ex
        Finally
            ' Each close has its own Try so that a reader or connection still Nothing cannot raise
            ' out of Finally or skip the other close.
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

    Public Property ProductID() As Int32
        Get
            Return proProductID
        End Get
        Set(ByVal value As Int32)
            proProductID = value
            dirtyProductID = True
        End Set
    End Property

    Public Property ProductName() As String
        Get
            Return proProductName
        End Get
        Set(ByVal value As String)
            proProductName = value
            dirtyProductName = True
        End Set
    End Property

    Public Property ProductDesc() As String
        Get
            Return proProductDesc
        End Get
        Set(ByVal value As String)
            proProductDesc = value
            dirtyProductDesc = True
        End Set
    End Property

    Public Property DefaultPrice() As Double
        Get
            Return proDefaultPrice
        End Get
        Set(ByVal value As Double)
            proDefaultPrice = value
            dirtyDefaultPrice = True
        End Set
    End Property

     Public Property TemplateId() As Int32
        Get
            Return protemplateid
        End Get
        Set(ByVal value As Int32)
            protemplateid = value
        End Set
    End Property

    Public ReadOnly Property IsDirty() As Boolean
        Get
            Return dirtyProductID Or dirtyProductName Or dirtyProductDesc Or dirtyDefaultPrice
        End Get
    End Property

    ''' <summary>
    ''' Insert and Update never clear the flags, so call this after a successful save if IsDirty
    ''' should track only unsaved changes.
    ''' </summary>
    Public Sub ResetDirty()
        dirtyProductID = False
        dirtyProductName = False
        dirtyProductDesc = False
        dirtyDefaultPrice = False
    End Sub

    ''' <summary>
    ''' ProductID is not sent. The first column of the first returned row is taken as the new ID and
    ''' replaces proProductID.
    ''' </summary>
    Public Sub Insert()
        Exception = Nothing
        Dim cn As SqlConnection = Nothing
        Dim dr As SqlDataReader = Nothing
        Dim p As SqlParameter = Nothing
        Try
            cn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If (cn.State <> ConnectionState.Open) Then Throw New Exception("Can not connect to the database.")
            Dim cmd As SqlCommand = cn.CreateCommand
            p = New SqlParameter
            p.ParameterName = "ProductName"
            p.SqlDbType = SqlDbType.NVarChar
            p.SqlValue = Me.proProductName
            cmd.Parameters.Add(p)
            p = New SqlParameter
            With p
                .ParameterName = "ProductDesc"
                .SqlDbType = SqlDbType.NVarChar
                ' The description is sent as NULL unless ProductDesc was set through its property
                ' since the last ResetDirty.
                If Not dirtyProductDesc Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = Me.proProductDesc
                End If
            End With
            cmd.Parameters.Add(p)
            p = New SqlParameter
            p.ParameterName = "DefaultPrice"
            p.SqlDbType = SqlDbType.Money
            ' Sent whether or not it was set, so a new row saved without a price carries the -1
            ' default.
            p.SqlValue = Me.proDefaultPrice
            cmd.Parameters.Add(p)
            p = New SqlParameter
            With p
                .ParameterName = "templateid"
                .SqlDbType = SqlDbType.Int
                If Me.proTemplateId = -1 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = Me.proTemplateId
                End If
            End With
            cmd.Parameters.Add(p)
            cmd.CommandText = "efs_INStblProducts"
            cmd.CommandType = CommandType.StoredProcedure
            dr = cmd.ExecuteReader
            ' With no returned row, Read gives False and dr(0) throws; the Catch records it and
            ' ProductID stays unchanged.
            dr.Read()
            Me.proProductID = dr(0)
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
    ''' Writes every current value to the row matching proProductID. Apart from ProductDesc, the
    ''' dirty flags are not consulted.
    ''' </summary>
    Public Sub Update()
        Exception = Nothing
        Dim cn As SqlConnection = Nothing
        Dim p As SqlParameter = Nothing
        Try
            cn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If (cn.State <> ConnectionState.Open) Then Throw New Exception("Can not connect to the database.")
            Dim cmd As SqlCommand = cn.CreateCommand
            p = New SqlParameter
            p.ParameterName = "ProductID"
            p.SqlDbType = SqlDbType.Int
            p.SqlValue = Me.proProductID
            cmd.Parameters.Add(p)
            p = New SqlParameter
            p.ParameterName = "ProductName"
            p.SqlDbType = SqlDbType.NVarChar
            p.SqlValue = Me.proProductName
            cmd.Parameters.Add(p)
            p = New SqlParameter
            With p
                .ParameterName = "ProductDesc"
                .SqlDbType = SqlDbType.NVarChar
                ' A row loaded by the constructor whose ProductDesc was not set again is updated
                ' with NULL here, because loading leaves this flag False.
                If Not dirtyProductDesc Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = Me.proProductDesc
                End If
            End With
            cmd.Parameters.Add(p)
            p = New SqlParameter
            p.ParameterName = "DefaultPrice"
            p.SqlDbType = SqlDbType.Money
            p.SqlValue = Me.proDefaultPrice
            cmd.Parameters.Add(p)
            p = New SqlParameter
             With p
                .ParameterName = "templateid"
                .SqlDbType = SqlDbType.Int
                If Me.proTemplateId = -1 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = Me.proTemplateId
                End If
            End With
            cmd.Parameters.Add(p)
            cmd.CommandText = "efs_UPDtblProducts"
            cmd.CommandType = CommandType.StoredProcedure
            ' The affected row count is not checked, so an ID matching no row finishes without
            ' recording an error.
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                cn.Close()
            Catch
            End Try
        End Try
    End Sub

    Public Sub Delete()
        Exception = Nothing
        Dim cn As SqlConnection = Nothing
        Dim p As SqlParameter = Nothing
        Try
            cn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If (cn.State <> ConnectionState.Open) Then Throw New Exception("Can not connect to the database.")
            Dim cmd As SqlCommand = cn.CreateCommand
            p = New SqlParameter
            p.ParameterName = "ProductID"
            p.SqlDbType = SqlDbType.Int
            p.SqlValue = Me.proProductID
            cmd.Parameters.Add(p)
            cmd.CommandText = "efs_DELtblProducts"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                cn.Close()
            Catch
            End Try
        End Try
    End Sub

End Class
