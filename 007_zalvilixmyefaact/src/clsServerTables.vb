' Maps rows from the support database into objects: clstblServerUpdate_row reads, inserts, updates
' and deletes one server-update record through stored procedures, while clstblSystem,
' clstblTemplate and clstblTemplateCategory are dictionaries filled from text queries. Each
' database method opens its own connection through Connection.GetSQLClientConnectionToSupport and
' closes it before returning. Errors are not thrown to the caller but stored in the object's
' public Exception field, so callers must check that field after every load or write. The row
' class tracks which properties were assigned so callers can see unsaved edits.
Imports System.Data.SqlClient
Imports SqlParameter = System.Data.SqlClient.SqlParameter
Imports zalvilix.sql

''' <summary>
''' Holds one server-update record with per-field dirty flags and a child detail object built from
''' its VersionID.
''' </summary>
Public Class clstblServerUpdate_row
  ''' <summary>
  ''' Set to the last caught error and cleared at the start of the constructor, Insert, Update and
  ''' Delete; Nothing afterwards means the call succeeded.
  ''' </summary>
  Public Exception As Exception = Nothing
  Public tblServerUpdateDetail As clstblServerUpdateDetail
  ''' <summary>
  ''' The -1, empty and 1/1/1990 defaults stay in place when no row is found or a column is NULL.
  ''' </summary>
  Private proVersionID As Integer = -1
  Private proVersion As String = String.Empty
  Private proVersionMajor As Integer = -1
  Private proVersionMinor1 As Integer = -1
  Private proVersionMinor2 As Integer = -1
  Private proVersionMinor3 As Integer = -1
  Private proReleased As Date = #1/1/1990#
  ''' <summary>
  ''' Set only by the property setters; the loading constructor fills the pro fields directly, so a
  ''' freshly loaded row starts clean.
  ''' </summary>
  Private dirtyVersionID As Boolean = False
  Private dirtyVersion As Boolean = False
  Private dirtyVersionMajor As Boolean = False
  Private dirtyVersionMinor1 As Boolean = False
  Private dirtyVersionMinor2 As Boolean = False
  Private dirtyVersionMinor3 As Boolean = False
  Private dirtyReleased As Boolean = False

  Sub New()
  End Sub

  ''' <summary>
  ''' Loads the row for VersionID via efs_GETtblServerUpdate and reads only the first result row;
  ''' with no rows the fields keep their defaults and tblServerUpdateDetail stays Nothing.
  ''' </summary>
  Sub New(ByVal VersionID As Integer)
    Exception = Nothing
    Dim con As SqlConnection = Nothing
    Dim odr As SqlDataReader = Nothing
    Try
      con = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      ' State 1 is ConnectionState.Open; any other state is turned into an exception so the Catch
      ' block records it.
      If con.State <> 1 Then Throw New Exception("Can not connect to the database.")
      Dim cmd As SqlCommand = con.CreateCommand
      Dim prm As SqlParameter
      prm = New SqlParameter
      prm.ParameterName = "VersionID"
      prm.SqlDbType = SqlDbType.Int
      prm.SqlValue = VersionID
      cmd.Parameters.Add(prm)
      cmd.CommandText = "efs_GETtblServerUpdate"
      cmd.CommandType = 4
      odr = cmd.ExecuteReader
      If odr.HasRows = True Then
        odr.Read()
        If odr.IsDBNull(odr.GetOrdinal("VersionID")) = False Then proVersionID = CType(odr(odr.GetOrdinal("VersionID")), Integer)
        If odr.IsDBNull(odr.GetOrdinal("Version")) = False Then proVersion = CType(odr(odr.GetOrdinal("Version")), String)
        If odr.IsDBNull(odr.GetOrdinal("VersionMajor")) = False Then proVersionMajor = CType(odr(odr.GetOrdinal("VersionMajor")), Integer)
        If odr.IsDBNull(odr.GetOrdinal("VersionMinor1")) = False Then proVersionMinor1 = CType(odr(odr.GetOrdinal("VersionMinor1")), Integer)
        If odr.IsDBNull(odr.GetOrdinal("VersionMinor2")) = False Then proVersionMinor2 = CType(odr(odr.GetOrdinal("VersionMinor2")), Integer)
        If odr.IsDBNull(odr.GetOrdinal("VersionMinor3")) = False Then proVersionMinor3 = CType(odr(odr.GetOrdinal("VersionMinor3")), Integer)
        If odr.IsDBNull(odr.GetOrdinal("Released")) = False Then proReleased = CType(odr(odr.GetOrdinal("Released")), Date)
        ' Built from the ID just read, so it is skipped when the row is not found.
        tblServerUpdateDetail = New clstblServerUpdateDetail(proVersionID)
      End If
    Catch ex As Exception
      Exception = ex
    Finally
      ' The nested Try blocks absorb the error raised when the reader or connection was never
      ' created because an earlier step failed.
      Try
        odr.Close()
      Catch ex As Exception
      End Try
      Try
        con.Close()
      Catch ex As Exception
      End Try
    End Try
  End Sub

  Public Property VersionID As Integer
    Get
      Return proVersionID
    End Get
    Set(value As Integer)
      proVersionID = value
      dirtyVersionID = True
      ' Changing the ID replaces the child detail object with a new one for the new ID, discarding
      ' the previous instance.
      tblServerUpdateDetail = New clstblServerUpdateDetail(proVersionID)
    End Set
  End Property

  Public Property Version As String
    Get
      Return proVersion
    End Get
    Set(value As String)
      proVersion = value
      dirtyVersion = True
    End Set
  End Property

  Public Property VersionMajor As Integer
    Get
      Return proVersionMajor
    End Get
    Set(value As Integer)
      proVersionMajor = value
      dirtyVersionMajor = True
    End Set
  End Property

  Public Property VersionMinor1 As Integer
    Get
      Return proVersionMinor1
    End Get
    Set(value As Integer)
      proVersionMinor1 = value
      dirtyVersionMinor1 = True
    End Set
  End Property

  Public Property VersionMinor2 As Integer
    Get
      Return proVersionMinor2
    End Get
    Set(value As Integer)
      proVersionMinor2 = value
      dirtyVersionMinor2 = True
    End Set
  End Property

  Public Property VersionMinor3 As Integer
    Get
      Return proVersionMinor3
    End Get
    Set(value As Integer)
      proVersionMinor3 = value
      dirtyVersionMinor3 = True
    End Set
  End Property

  Public Property Released As Date
    Get
      Return proReleased
    End Get
    Set(value As Date)
      proReleased = value
      dirtyReleased = True
    End Set
  End Property

  ''' <summary>
  ''' True when any setter ran since construction or the last ResetDirty; Insert and Update do not
  ''' clear the flags, so callers reset them after a successful save.
  ''' </summary>
  Public ReadOnly Property IsDirty As Boolean
    Get
      Return dirtyVersionID Or
             dirtyVersion Or
             dirtyVersionMajor Or
             dirtyVersionMinor1 Or
             dirtyVersionMinor2 Or
             dirtyVersionMinor3 Or
             dirtyReleased
    End Get
  End Property

  Public Sub ResetDirty()
    dirtyVersionID = False
    dirtyVersion = False
    dirtyVersionMajor = False
    dirtyVersionMinor1 = False
    dirtyVersionMinor2 = False
    dirtyVersionMinor3 = False
    dirtyReleased = False
  End Sub

  ''' <summary>
  ''' Runs efs_INStblServerUpdate with every field except VersionID and stores the value in the
  ''' first column of the first returned row as the new VersionID.
  ''' </summary>
  Public Sub Insert()
    Exception = Nothing
    Dim con As SqlConnection = Nothing
    Dim dr As SqlDataReader = Nothing
    Dim prm As SqlParameter = Nothing
    Try
      con = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      If con.State <> 1 Then Throw New Exception("Can not connect to the database.")
      Dim cmd As SqlCommand = con.CreateCommand
      prm = New SqlParameter
      prm.ParameterName = "Version"
      prm.SqlDbType = SqlDbType.NVarChar
      prm.SqlValue = proVersion
      cmd.Parameters.Add(prm)
      prm = New SqlParameter
      prm.ParameterName = "VersionMajor"
      prm.SqlDbType = SqlDbType.Int
      prm.SqlValue = proVersionMajor
      cmd.Parameters.Add(prm)
      prm = New SqlParameter
      prm.ParameterName = "VersionMinor1"
      prm.SqlDbType = SqlDbType.Int
      prm.SqlValue = proVersionMinor1
      cmd.Parameters.Add(prm)
      prm = New SqlParameter
      prm.ParameterName = "VersionMinor2"
      prm.SqlDbType = SqlDbType.Int
      prm.SqlValue = proVersionMinor2
      cmd.Parameters.Add(prm)
      prm = New SqlParameter
      prm.ParameterName = "VersionMinor3"
      prm.SqlDbType = SqlDbType.Int
      prm.SqlValue = proVersionMinor3
      cmd.Parameters.Add(prm)
      prm = New SqlParameter
      With prm
        .ParameterName = "Released"
        .SqlDbType = SqlDbType.DateTime
        ' Released is sent only if assigned through its property since construction or ResetDirty;
        ' otherwise NULL goes to the procedure, even when proReleased holds a loaded date.
        If dirtyReleased = False Then .SqlValue = DBNull.Value Else .SqlValue = proReleased
      End With
      cmd.Parameters.Add(prm)
      cmd.CommandText = "efs_INStblServerUpdate"
      cmd.CommandType = 4
      ' If the procedure returns no row, Read yields False and Item(0) throws, leaving
      ' proVersionID unchanged and the error in Exception.
      dr = cmd.ExecuteReader
      dr.Read()
      proVersionID = dr.Item(0)
    Catch ex As Exception
      Exception = ex
    Finally
      Try
        dr.Close()
      Catch ex As Exception
      End Try
      Try
        con.Close()
      Catch ex As Exception
      End Try
    End Try
  End Sub

  ''' <summary>
  ''' Writes all fields for the row whose key is proVersionID through efs_UPDtblServerUpdate; a row
  ''' never loaded or inserted still carries -1 as that key.
  ''' </summary>
  Public Sub Update()
    Exception = Nothing
    Dim con As SqlConnection = Nothing
    Dim prm As SqlParameter = Nothing
    Try
      con = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      If con.State <> 1 Then Throw New Exception("Can not connect to the database.")
      Dim cmd As SqlCommand = con.CreateCommand
      prm = New SqlParameter
      prm.ParameterName = "VersionID"
      prm.SqlDbType = SqlDbType.Int
      prm.SqlValue = proVersionID
      cmd.Parameters.Add(prm)
      prm = New SqlParameter
      prm.ParameterName = "Version"
      prm.SqlDbType = SqlDbType.NVarChar
      prm.SqlValue = proVersion
      cmd.Parameters.Add(prm)
      prm = New SqlParameter
      prm.ParameterName = "VersionMajor"
      prm.SqlDbType = SqlDbType.Int
      prm.SqlValue = proVersionMajor
      cmd.Parameters.Add(prm)
      prm = New SqlParameter
      prm.ParameterName = "VersionMinor1"
      prm.SqlDbType = SqlDbType.Int
      prm.SqlValue = proVersionMinor1
      cmd.Parameters.Add(prm)
      prm = New SqlParameter
      prm.ParameterName = "VersionMinor2"
      prm.SqlDbType = SqlDbType.Int
      prm.SqlValue = proVersionMinor2
      cmd.Parameters.Add(prm)
      prm = New SqlParameter
      prm.ParameterName = "VersionMinor3"
      prm.SqlDbType = SqlDbType.Int
      prm.SqlValue = proVersionMinor3
      cmd.Parameters.Add(prm)
      prm = New SqlParameter
      With prm
        .ParameterName = "Released"
        .SqlDbType = SqlDbType.DateTime
        ' Same dirty-flag rule as Insert: an unassigned Released is written as NULL.
        If dirtyReleased = False Then .SqlValue = DBNull.Value Else .SqlValue = proReleased
      End With
      cmd.Parameters.Add(prm)

      cmd.CommandText = "efs_UPDtblServerUpdate"
      cmd.CommandType = 4
      cmd.ExecuteNonQuery()
    Catch ex As Exception
      Exception = ex
    Finally
      Try
        con.Close()
      Catch ex As Exception
      End Try
    End Try
  End Sub

  ''' <summary>
  ''' Deletes by proVersionID and leaves the in-memory fields and detail object untouched.
  ''' </summary>
  Public Sub Delete()
    Exception = Nothing
    Dim con As SqlConnection = Nothing
    Dim prm As SqlParameter = Nothing
    Try
      con = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      If con.State <> 1 Then Throw New Exception("Can not connect to the database.")
      Dim cmd As SqlCommand = con.CreateCommand
      prm = New SqlParameter
      prm.ParameterName = "VersionID"
      prm.SqlDbType = SqlDbType.Int
      prm.SqlValue = proVersionID
      cmd.Parameters.Add(prm)

      cmd.CommandText = "efs_DELtblServerUpdate"
      cmd.CommandType = 4
      cmd.ExecuteNonQuery()
    Catch ex As Exception
      Exception = ex
    Finally
      Try
        con.Close()
      Catch ex As Exception
      End Try
    End Try
  End Sub

End Class

''' <summary>
''' A dictionary of system settings keyed by lowercased Type.
''' </summary>
Public Class clstblSystem
  Inherits Dictionary(Of String, clstblSystem_row)
  Public Exception As Exception

  Sub New()
  End Sub

  ''' <summary>
  ''' Reads every row of the query and adds it to this dictionary; Exception is not cleared first,
  ''' so a value from an earlier call remains unless this call records a new one.
  ''' </summary>
  Public Sub Load(Optional Stmt As String = "")
    Dim con As SqlConnection = Nothing
    Dim odr As SqlDataReader = Nothing
    Try
      con = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      If con.State <> 1 Then
        Exception = New Exception("Can not connect to the database.")
        Throw Exception
      End If
      Dim cmd As SqlCommand = con.CreateCommand
      cmd.CommandTimeout = 120
      ' An empty Stmt selects the whole table ordered by Type; a custom statement must still
      ' return columns named Type and Value, or GetOrdinal throws and loading stops.
      If Stmt.Length = 0 Then cmd.CommandText = "SELECT * FROM tblSystem ORDER BY [Type]" Else cmd.CommandText = Stmt
      cmd.CommandType = 1
      odr = cmd.ExecuteReader
      cmd = Nothing
      If odr.HasRows = True Then
        Dim tblSystem_row As clstblSystem_row
        While odr.Read
          tblSystem_row = New clstblSystem_row
          With tblSystem_row
            ' Lowercasing makes keys case-normalized, so callers must look up settings with
            ' lowercase names; a NULL Type leaves the key as String.Empty.
            If odr.IsDBNull(odr.GetOrdinal("Type")) = False Then .Type = CType(odr(odr.GetOrdinal("Type")), String).ToLower
            If odr.IsDBNull(odr.GetOrdinal("Value")) = False Then .Value = CType(odr(odr.GetOrdinal("Value")), String)
          End With
          ' Add throws on a duplicate key, including a repeat Load on the same instance or two
          ' types differing only by case; the error is caught and rows added before it remain.
          Add(tblSystem_row.Type, tblSystem_row)
        End While
      End If
    Catch ex As Exception
      Exception = ex
    Finally
      Try
        odr.Close()
      Catch ex As Exception
      End Try
      Try
        con.Close()
      Catch ex As Exception
      End Try
    End Try
  End Sub

  ''' <summary>
  ''' Returns the key at position Index in the Keys enumeration, e.g. with keys a, b, c an Index of
  ''' 1 returns b; a negative or too large Index returns String.Empty.
  ''' </summary>
  Function GetKey(ByVal Index As Integer) As String
    Dim Pos As Integer = 0
    For Each key As String In Keys
      If Index = Pos Then Return key Else Pos += 1
    Next
    Return String.Empty
  End Function

End Class

Public Class clstblSystem_row
  Public Exception As Exception
  Private proType As String = String.Empty
  Private proValue As String = String.Empty

  Sub New()
  End Sub

  Public Property Type As String
    Get
      Return proType
    End Get
    Set(value As String)
      proType = value
    End Set
  End Property

  Public Property Value As String
    Get
      Return proValue
    End Get
    Set(value As String)
      proValue = value
    End Set
  End Property

End Class

''' <summary>
''' A dictionary of template rows keyed by templateid, filled by the Stmt constructor.
''' </summary>
Public Class clstblTemplate
  Inherits Dictionary(Of Integer, clstblTemplate_row)

  Public Exception As Exception = Nothing

  Sub New()
  End Sub

  ''' <summary>
  ''' An empty Stmt loads the whole table; a Nothing Stmt makes Stmt.Length throw, which is caught
  ''' into Exception and leaves the dictionary empty.
  ''' </summary>
  Sub New(ByVal Stmt As String)
    Exception = Nothing
    Dim con As SqlConnection = Nothing
    Dim odr As SqlDataReader = Nothing
    Try
      con = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      If con.State <> 1 Then Throw New Exception("Can not connect to the database.")
      Dim cmd As SqlCommand = con.CreateCommand
      cmd.CommandTimeout = 120
      If Stmt.Length = 0 Then cmd.CommandText = "SELECT * FROM tblTemplate" Else cmd.CommandText = Stmt
      cmd.CommandType = 1
      odr = cmd.ExecuteReader
      cmd = Nothing
      If odr.HasRows = True Then
        Dim tblTemplate_row As clstblTemplate_row
        While odr.Read
          tblTemplate_row = New clstblTemplate_row
          With tblTemplate_row
            If odr.IsDBNull(odr.GetOrdinal("templateid")) = False Then .templateid = odr(odr.GetOrdinal("templateid"))
            If odr.IsDBNull(odr.GetOrdinal("template")) = False Then .template = odr(odr.GetOrdinal("template"))
            If odr.IsDBNull(odr.GetOrdinal("templatedesc")) = False Then .templatedesc = odr(odr.GetOrdinal("templatedesc"))
            If odr.IsDBNull(odr.GetOrdinal("categoryid")) = False Then .categoryid = odr(odr.GetOrdinal("categoryid"))
            ' The stored number is cast straight to the CommandType enum.
            If odr.IsDBNull(odr.GetOrdinal("commandtype")) = False Then .commandtype = CType(odr(odr.GetOrdinal("commandtype")), CommandType)
            If odr.IsDBNull(odr.GetOrdinal("commandtext")) = False Then .commandtext = odr(odr.GetOrdinal("commandtext"))
            If odr.IsDBNull(odr.GetOrdinal("emailsubject")) = False Then .eMailSubject = odr(odr.GetOrdinal("emailsubject"))
            ' Read without a DBNull check, so every query must return an emailformat column.
            .eMailFormat = odr(odr.GetOrdinal("emailformat"))
            ' Clears the dirty state raised by the assignments above so loaded rows count as
            ' unchanged.
            .ResetDirty()
          End With
          ' A repeated templateid makes Add throw, ending the load with only the earlier rows
          ' kept.
          Add(tblTemplate_row.templateid, tblTemplate_row)
        End While
      End If
    Catch ex As Exception
      Exception = ex
    Finally
      Try
        odr.Close()
      Catch ex As Exception
      End Try
      Try
        con.Close()
      Catch ex As Exception
      End Try
    End Try
  End Sub

End Class

''' <summary>
''' A dictionary of template categories keyed by categoryid, loaded the same way as clstblTemplate.
''' </summary>
Public Class clstblTemplateCategory
  Inherits Dictionary(Of Integer, clstblTemplateCategory_row)

  Public Exception As Exception = Nothing

  Sub New()
  End Sub

  ''' <summary>
  ''' An empty Stmt loads all categories; a custom statement must return categoryid and category
  ''' columns.
  ''' </summary>
  Sub New(ByVal Stmt As String)
    Exception = Nothing
    Dim con As SqlConnection = Nothing
    Dim odr As SqlDataReader = Nothing
    Try
      con = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      If con.State <> 1 Then Throw New Exception("Can not connect to the database.")
      Dim cmd As SqlCommand = con.CreateCommand
      cmd.CommandTimeout = 120
      If Stmt.Length = 0 Then cmd.CommandText = "SELECT * FROM tblTemplateCategory" Else cmd.CommandText = Stmt
      cmd.CommandType = 1
      odr = cmd.ExecuteReader
      cmd = Nothing
      If odr.HasRows = True Then
        Dim tblTemplateCategory_row As clstblTemplateCategory_row
        While odr.Read
          tblTemplateCategory_row = New clstblTemplateCategory_row
          With tblTemplateCategory_row
            If odr.IsDBNull(odr.GetOrdinal("categoryid")) = False Then .categoryid = odr(odr.GetOrdinal("categoryid"))
            If odr.IsDBNull(odr.GetOrdinal("category")) = False Then .category = odr(odr.GetOrdinal("category"))
            ' Resetting after filling keeps loaded rows from reporting unsaved edits.
            .ResetDirty()
          End With
          ' A duplicate categoryid throws inside Add and stops the load, leaving the earlier rows
          ' in place.
          Add(tblTemplateCategory_row.categoryid, tblTemplateCategory_row)
        End While
      End If
    Catch ex As Exception
      Exception = ex
    Finally
      Try
        odr.Close()
      Catch ex As Exception
      End Try
      Try
        con.Close()
      Catch ex As Exception
      End Try
    End Try
  End Sub

End Class
