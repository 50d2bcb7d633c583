' Represents one tblMailLog entry with a dirty flag per field, and loads, inserts, updates and
' deletes itself through the efs_GET, efs_INS, efs_UPD and efs_DEL tblMailLog procedures. Each
' setter raises its flag; IsDirty ORs the flags and ResetDirty clears them. Update uses the flags
' for the three address fields and sends NULL for any not set since the last reset. Insert stores
' the new UniqueId returned by the procedure, which Update and Delete then use as their key. Each
' database method clears Exception first and records any failure there instead of throwing.
Imports Microsoft.VisualBasic
Public Class clstblMailLog_row
  Public Exception As Exception = Nothing

  ''' <summary>
  ''' Creates a blank row with -1 ids and empty strings, to be filled through the properties.
  ''' </summary>
  Public Sub New()
  End Sub

  ''' <summary>
  ''' Values go straight into the private fields and bypass the setters, so every dirty flag stays
  ''' False after loading.
  ''' </summary>
  Public Sub New(ByVal UniqueId As Integer)
    Exception = Nothing
    Dim cn As SqlClient.SqlConnection = Nothing
    Dim dr As SqlClient.SqlDataReader = Nothing
    Try
      cn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      If cn.State <> ConnectionState.Open Then Throw New Exception("Can not connect to the database.")
      Dim Cmd As SqlClient.SqlCommand = cn.CreateCommand()
      Dim p As SqlClient.SqlParameter = Nothing

      p = New System.Data.SqlClient.SqlParameter
      p.ParameterName = "UniqueId"
      p.SqlDbType = System.Data.SqlDbType.Int
      p.SqlValue = UniqueId
      Cmd.Parameters.Add(p)

      Cmd.CommandText = "efs_GETtblMailLog"
      Cmd.CommandType = CommandType.StoredProcedure
      dr = Cmd.ExecuteReader()
      ' When no row matches, every field keeps its default, so UniqueId stays -1; if several rows
      ' come back, only the first is read.
      If dr.HasRows Then
        dr.Read()
        If Not dr.IsDBNull(dr.GetOrdinal("UniqueId")) Then proUniqueId = CInt(dr.Item(dr.GetOrdinal("UniqueId")))
        If Not dr.IsDBNull(dr.GetOrdinal("Subject")) Then proSubject = CStr(dr.Item(dr.GetOrdinal("Subject")))
        If Not dr.IsDBNull(dr.GetOrdinal("Sent")) Then proSent = CDate(dr.Item(dr.GetOrdinal("Sent")))
        If Not dr.IsDBNull(dr.GetOrdinal("SentBy")) Then proSentBy = CStr(dr.Item(dr.GetOrdinal("SentBy")))
        If Not dr.IsDBNull(dr.GetOrdinal("To_Addr")) Then proTo_Addr = CStr(dr.Item(dr.GetOrdinal("To_Addr")))
        If Not dr.IsDBNull(dr.GetOrdinal("Cc_Addr")) Then proCc_Addr = CStr(dr.Item(dr.GetOrdinal("Cc_Addr")))
        If Not dr.IsDBNull(dr.GetOrdinal("Bc_Addr")) Then proBc_Addr = CStr(dr.Item(dr.GetOrdinal("Bc_Addr")))
        If Not dr.IsDBNull(dr.GetOrdinal("Result")) Then proResult = CStr(dr.Item(dr.GetOrdinal("Result")))
        ' A NULL here fails the cast, which is recorded in Exception, and the fields already set
        ' above are kept.
        proActionInitiatedBy = CInt(dr.Item(dr.GetOrdinal("ActionInitiatedBy")))
      End If
    Catch ex As Exception
      Exception = ex
    Finally
      Try
        dr.Close()
      Catch ex As Exception
      End Try
      Try
        cn.Close()
      Catch ex As Exception
      End Try
    End Try
  End Sub

#Region "   Properties"

  ''' <summary>
  ''' Defaults double as empty markers: -1 for ids, String.Empty for text and 1/1/1990 for Sent.
  ''' </summary>
  Private proUniqueId As Integer = -1
  Private proSubject As String = String.Empty
  Private proSent As Date = #1/1/1990#
  Private proSentBy As String = String.Empty
  Private proTo_Addr As String = String.Empty
  Private proCc_Addr As String = String.Empty
  Private proBc_Addr As String = String.Empty
  Private proResult As String = String.Empty
  Private proActionInitiatedBy As Integer = -1

  ''' <summary>
  ''' There is one flag per property, raised by its setter even when the value is unchanged and
  ''' cleared only by ResetDirty.
  ''' </summary>
  Private dirtyUniqueId As Boolean = False
  Private dirtySubject As Boolean = False
  Private dirtySent As Boolean = False
  Private dirtySentBy As Boolean = False
  Private dirtyTo_Addr As Boolean = False
  Private dirtyCc_Addr As Boolean = False
  Private dirtyBc_Addr As Boolean = False
  Private dirtyResult As Boolean = False
  Private dirtyActionInitiatedBy As Boolean = False

  Public Property UniqueId() As Integer
    Get
      Return proUniqueId
    End Get
    Set(ByVal Value As Integer)
      proUniqueId = Value
      dirtyUniqueId = True
    End Set
  End Property

  Public Property Subject() As String
    Get
      Return proSubject
    End Get
    Set(ByVal Value As String)
      proSubject = Value
      dirtySubject = True
    End Set
  End Property

  Public Property Sent() As Date
    Get
      Return proSent
    End Get
    Set(ByVal Value As Date)
      proSent = Value
      dirtySent = True
    End Set
  End Property

  Public Property SentBy() As String
    Get
      Return proSentBy
    End Get
    Set(ByVal Value As String)
      proSentBy = Value
      dirtySentBy = True
    End Set
  End Property

  Public Property To_Addr() As String
    Get
      Return proTo_Addr
    End Get
    Set(ByVal Value As String)
      proTo_Addr = Value
      dirtyTo_Addr = True
    End Set
  End Property

  Public Property Cc_Addr() As String
    Get
      Return proCc_Addr
    End Get
    Set(ByVal Value As String)
      proCc_Addr = Value
      dirtyCc_Addr = True
    End Set
  End Property

  Public Property Bc_Addr() As String
    Get
      Return proBc_Addr
    End Get
    Set(ByVal Value As String)
      proBc_Addr = Value
      dirtyBc_Addr = True
    End Set
  End Property

  Public Property Result() As String
    Get
      Return proResult
    End Get
    Set(ByVal Value As String)
      proResult = Value
      dirtyResult = True
    End Set
  End Property

  Public Property ActionInitiatedBy() As Integer
    Get
      Return proActionInitiatedBy
    End Get
    Set(ByVal Value As Integer)
      proActionInitiatedBy = Value
      dirtyActionInitiatedBy = True
    End Set
  End Property

  ''' <summary>
  ''' True when any property has been assigned since construction or since the last ResetDirty.
  ''' </summary>
  Public ReadOnly Property IsDirty() As Boolean
    Get
      Return (dirtyUniqueId Or dirtySubject Or dirtySent Or dirtySentBy Or dirtyTo_Addr Or dirtyCc_Addr Or dirtyBc_Addr Or dirtyResult Or dirtyActionInitiatedBy)
    End Get
  End Property

  ''' <summary>
  ''' The collection loader calls this after filling a row. Insert, Update and Delete do not call
  ''' it, so the flags stay raised after saving.
  ''' </summary>
  Public Sub ResetDirty()
    dirtyUniqueId = False
    dirtySubject = False
    dirtySent = False
    dirtySentBy = False
    dirtyTo_Addr = False
    dirtyCc_Addr = False
    dirtyBc_Addr = False
    dirtyResult = False
    dirtyActionInitiatedBy = False
  End Sub
#End Region


  ''' <summary>
  ''' UniqueId is not sent; the first column of the procedure's result supplies it.
  ''' </summary>
  Public Sub Insert()
    Exception = Nothing
    Dim cn As SqlClient.SqlConnection = Nothing
    Dim dr As SqlClient.SqlDataReader = Nothing
    Dim p As SqlClient.SqlParameter = Nothing
    Try
      cn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      If cn.State <> ConnectionState.Open Then Throw New Exception("Can not connect to the database.")
      Dim Cmd As SqlClient.SqlCommand = cn.CreateCommand()

      p = New System.Data.SqlClient.SqlParameter
      p.ParameterName = "Subject"
      p.SqlDbType = SqlDbType.NVarChar
      p.SqlValue = proSubject
      Cmd.Parameters.Add(p)

      p = New System.Data.SqlClient.SqlParameter
      With p
        .ParameterName = "SentBy"
        .SqlDbType = SqlDbType.NVarChar
        ' SentBy and the three address fields turn an empty string into NULL, so an empty Cc_Addr
        ' is stored as NULL rather than as ''. Subject and Result are sent unchanged.
        If proSentBy.Length = 0 Then
          .SqlValue = DBNull.Value
        Else
          .SqlValue = proSentBy
        End If
      End With
      Cmd.Parameters.Add(p)

      p = New System.Data.SqlClient.SqlParameter
      With p
        .ParameterName = "To_Addr"
        .SqlDbType = SqlDbType.NVarChar
        If proTo_Addr.Length = 0 Then
          .SqlValue = DBNull.Value
        Else
          .SqlValue = proTo_Addr
        End If
      End With
      Cmd.Parameters.Add(p)

      p = New System.Data.SqlClient.SqlParameter
      With p
        .ParameterName = "Cc_Addr"
        .SqlDbType = SqlDbType.NVarChar
        If proCc_Addr.Length = 0 Then
          .SqlValue = DBNull.Value
        Else
          .SqlValue = proCc_Addr
        End If
      End With
      Cmd.Parameters.Add(p)

      p = New System.Data.SqlClient.SqlParameter
      With p
        .ParameterName = "Bc_Addr"
        .SqlDbType = SqlDbType.NVarChar
        ' This reads the property rather than the field, but both give the same proBc_Addr value.
        If Bc_Addr.Length = 0 Then
          .SqlValue = DBNull.Value
        Else
          .SqlValue = proBc_Addr
        End If
      End With
      Cmd.Parameters.Add(p)

      p = New System.Data.SqlClient.SqlParameter
      p.ParameterName = "Result"
      p.SqlDbType = SqlDbType.NVarChar
      p.SqlValue = proResult
      Cmd.Parameters.Add(p)

      p = New System.Data.SqlClient.SqlParameter
      p.ParameterName = "ActionInitiatedBy"
      p.SqlDbType = SqlDbType.Int
      p.SqlValue = proActionInitiatedBy
      Cmd.Parameters.Add(p)

      Cmd.CommandText = "efs_INStblMailLog"
      Cmd.CommandType = CommandType.StoredProcedure
      ' ExecuteReader is used because the procedure returns a row, and its first column becomes
      ' the new UniqueId. If no row comes back, Read returns False and reading column 0 throws
      ' into the Catch, leaving UniqueId at its old value.
      dr = Cmd.ExecuteReader()
      dr.Read()
      proUniqueId = CInt(dr.Item(0))
    Catch ex As Exception
      Exception = ex
    Finally
      Try
        dr.Close()
      Catch ex As Exception
      End Try

      Try
        cn.Close()
      Catch ex As Exception
      End Try
    End Try
  End Sub

  ''' <summary>
  ''' The record is keyed by the current UniqueId, so it must first be loaded or inserted; with the
  ''' default -1 the key matches no inserted id.
  ''' </summary>
  Public Sub Update()
    Exception = Nothing
    Dim cn As SqlClient.SqlConnection = Nothing
    Dim p As SqlClient.SqlParameter = Nothing
    Try
      cn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      If cn.State <> ConnectionState.Open Then Throw New Exception("Can not connect to the database.")
      Dim Cmd As SqlClient.SqlCommand = cn.CreateCommand()
      p = New System.Data.SqlClient.SqlParameter
      p.ParameterName = "UniqueId"
      p.SqlDbType = SqlDbType.Int
      p.SqlValue = proUniqueId
      Cmd.Parameters.Add(p)

      p = New System.Data.SqlClient.SqlParameter
      p.ParameterName = "Subject"
      p.SqlDbType = SqlDbType.NVarChar
      p.SqlValue = proSubject
      Cmd.Parameters.Add(p)

      p = New System.Data.SqlClient.SqlParameter
      ' Unlike Insert, an empty SentBy is sent here as an empty string rather than NULL.
      p.ParameterName = "SentBy"
      p.SqlDbType = SqlDbType.NVarChar
      p.SqlValue = proSentBy
      Cmd.Parameters.Add(p)

      p = New System.Data.SqlClient.SqlParameter
      With p
        .ParameterName = "To_Addr"
        .SqlDbType = SqlDbType.NVarChar
        ' Address fields not assigned since the last reset go as NULL. For example, a row loaded
        ' by UniqueId with only Cc_Addr changed sends NULL for To_Addr and Bc_Addr; how NULL is
        ' handled rests with the procedure.
        If dirtyTo_Addr = False Then
          .SqlValue = DBNull.Value
        Else
          .SqlValue = proTo_Addr
        End If
      End With
      Cmd.Parameters.Add(p)

      p = New System.Data.SqlClient.SqlParameter
      With p
        .ParameterName = "Cc_Addr"
        .SqlDbType = SqlDbType.NVarChar
        If dirtyCc_Addr = False Then
          .SqlValue = DBNull.Value
        Else
          .SqlValue = proCc_Addr
        End If
      End With
      Cmd.Parameters.Add(p)

      p = New System.Data.SqlClient.SqlParameter
      With p
        .ParameterName = "Bc_Addr"
        .SqlDbType = SqlDbType.NVarChar
        If dirtyBc_Addr = False Then
          .SqlValue = DBNull.Value
        Else
          .SqlValue = proBc_Addr
        End If
      End With
      Cmd.Parameters.Add(p)

      p = New System.Data.SqlClient.SqlParameter
      p.ParameterName = "Result"
      p.SqlDbType = SqlDbType.NVarChar
      p.SqlValue = proResult
      Cmd.Parameters.Add(p)

      p = New System.Data.SqlClient.SqlParameter
      p.ParameterName = "ActionInitiatedBy"
      p.SqlDbType = SqlDbType.Int
      p.SqlValue = proActionInitiatedBy
      Cmd.Parameters.Add(p)

      Cmd.CommandText = "efs_UPDtblMailLog"
      Cmd.CommandType = System.Data.CommandType.StoredProcedure
      Cmd.ExecuteNonQuery()
    Catch ex As Exception
      Exception = ex
    Finally
      ' cn is Nothing when the connection call threw, and the inner Try keeps that Close failure
      ' contained.
      Try
        cn.Close()
      Catch ex As Exception
      End Try
    End Try
  End Sub

  ''' <summary>
  ''' Removes the record keyed by the current UniqueId. The object's fields are not changed, so it
  ''' still holds the deleted values afterwards.
  ''' </summary>
  Public Sub Delete()
    Exception = Nothing
    Dim cn As SqlClient.SqlConnection = Nothing
    Dim p As SqlClient.SqlParameter = Nothing
    Try
      cn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      If cn.State <> ConnectionState.Open Then Throw New Exception("Can not connect to the database.")
      Dim Cmd As SqlClient.SqlCommand = cn.CreateCommand()
      p = New System.Data.SqlClient.SqlParameter
      p.ParameterName = "UniqueId"
      p.SqlDbType = SqlDbType.Int
      p.SqlValue = proUniqueId
      Cmd.Parameters.Add(p)

      Cmd.CommandText = "efs_DELtblMailLog"
      Cmd.CommandType = System.Data.CommandType.StoredProcedure
      Cmd.ExecuteNonQuery()
    Catch ex As Exception
      Exception = ex
    Finally
      Try
        cn.Close()
      Catch ex As Exception
      End Try
    End Try
  End Sub

End Class
