' Loads, holds and saves the rows of the tblServerUpdateDetail table, where each row names a
' database, a file, its position in UpdateOrder and whether it runs in a transaction, grouped by
' VersionID. clstblServerUpdateDetail is a dictionary of rows keyed by DetailID, filled either by
' a caller-supplied SELECT or by a VersionID filter. clstblServerUpdateDetail_row holds one row,
' tracks which fields were set through its properties, and calls stored procedures to fetch,
' insert, update or delete itself. Every database call opens its own connection and closes it in
' Finally. No method throws to its caller: each failure goes into the public Exception field,
' which callers must check after every call.
Option Explicit On
Option Strict On

Imports zalvilix.sql
Imports System.Data.SqlClient
Imports SqlParameter = System.Data.SqlClient.SqlParameter

''' <summary>
''' Collection of detail rows keyed by DetailID. If loading fails partway, the rows already read
''' stay in the dictionary and the failure is stored in Exception.
''' </summary>
Public Class clstblServerUpdateDetail : Inherits Dictionary(Of Integer, clstblServerUpdateDetail_row)
   Public Exception As Exception = Nothing
   Public Sub New()
   End Sub

   ''' <summary>
   ''' Runs Stmt as plain SQL text, or the default full-table query when Stmt is empty. The result
   ''' set must contain all six columns read below, because GetOrdinal throws for a missing name and
   ''' that ends the load.
   ''' </summary>
   Public Sub New(ByVal Stmt As String)
      Exception = Nothing
      Dim cnn As SqlConnection = Nothing
      Dim sdr As SqlDataReader = Nothing

      Try
         cnn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)

         ' A connection that is not open becomes an exception here, so the Catch below records it
         ' in the same way as any other failure.
         If cnn.State <> ConnectionState.Open Then
            Throw New Exception("Can not connect to the database.")
         End If

         Dim cmd As SqlCommand = cnn.CreateCommand()

         ' An empty Stmt loads every row, ordered by VersionID, then DatabaseName, then
         ' UpdateOrder.
         If Stmt.Length = 0 Then
            cmd.CommandText = "SELECT * FROM tblServerUpdateDetail ORDER BY VersionID, DatabaseName, UpdateOrder"
         Else
            cmd.CommandText = Stmt
         End If

         cmd.CommandType = CommandType.Text
         sdr = cmd.ExecuteReader()
         ' This only drops the local reference. The reader that was already opened stays usable.
         cmd = Nothing

         Do While sdr.Read
            Dim row As New clstblServerUpdateDetail_row()

            With row
               ' A NULL column leaves the row default (-1 or String.Empty). A row with a NULL
               ' DetailID is therefore keyed as -1.
               If Not sdr.IsDBNull(sdr.GetOrdinal("DetailID")) Then
                  .DetailID = CInt(sdr(sdr.GetOrdinal("DetailID")))
               End If
               If Not sdr.IsDBNull(sdr.GetOrdinal("VersionID")) Then
                  .VersionID = CInt(sdr(sdr.GetOrdinal("VersionID")))
               End If
               If Not sdr.IsDBNull(sdr.GetOrdinal("DatabaseName")) Then
                  .DatabaseName = CStr(sdr(sdr.GetOrdinal("DatabaseName")))
               End If
               If Not sdr.IsDBNull(sdr.GetOrdinal("FileName")) Then
                  .FileName = CStr(sdr(sdr.GetOrdinal("FileName")))
               End If
               If Not sdr.IsDBNull(sdr.GetOrdinal("UpdateOrder")) Then
                  .UpdateOrder = CInt(sdr(sdr.GetOrdinal("UpdateOrder")))
               End If
               If Not sdr.IsDBNull(sdr.GetOrdinal("UseTransaction")) Then
                  .UseTransaction = CBool(sdr(sdr.GetOrdinal("UseTransaction")))
               End If

               ' The setters above mark each field dirty, so the flags are cleared here. Without
               ' this step, every freshly loaded row would report IsDirty = True.
               .ResetDirty()
            End With

            ' Dictionary.Add throws on a duplicate DetailID. That exception ends the loop through
            ' the Catch, and the rows added before it remain.
            Add(row.DetailID, row)
         Loop

      Catch ex As Exception
         Exception = ex
      Finally
         ' Each Close has its own Try, so a failure closing the reader does not stop the
         ' connection from closing. If sdr was never assigned, the failing call is simply
         ' swallowed.
         Try
            sdr.Close()
         Catch ex As Exception
            'do nothing.
         End Try

         Try
            cnn.Close()
         Catch ex As Exception
            'do noting.
         End Try

      End Try
   End Sub

   ''' <summary>
   ''' Loads the rows of one version. For example, VersionID 7 produces "... WHERE VersionID = 7
   ''' ORDER BY DatabaseName, UpdateOrder", so each database's files come in UpdateOrder sequence.
   ''' </summary>
   Public Sub New(ByVal VersionID As Integer)
      Exception = Nothing
      Dim cnn As SqlConnection = Nothing
      Dim sdr As SqlDataReader = Nothing

      Try
         cnn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)

         If cnn.State <> ConnectionState.Open Then
            Throw New Exception("Can not connect to the database.")
         End If

         Dim cmd As SqlCommand = cnn.CreateCommand()
         cmd.CommandText = "SELECT * FROM tblServerUpdateDetail WHERE VersionID = " + VersionID.ToString + " ORDER BY DatabaseName, UpdateOrder"
         cmd.CommandType = CommandType.Text
         sdr = cmd.ExecuteReader()

         Do While sdr.Read
            Dim row As New clstblServerUpdateDetail_row()

            With row
               If Not sdr.IsDBNull(sdr.GetOrdinal("DetailID")) Then
                  .DetailID = CInt(sdr(sdr.GetOrdinal("DetailID")))
               End If
               If Not sdr.IsDBNull(sdr.GetOrdinal("VersionID")) Then
                  .VersionID = CInt(sdr(sdr.GetOrdinal("VersionID")))
               End If
               If Not sdr.IsDBNull(sdr.GetOrdinal("DatabaseName")) Then
                  .DatabaseName = CStr(sdr(sdr.GetOrdinal("DatabaseName")))
               End If
               If Not sdr.IsDBNull(sdr.GetOrdinal("FileName")) Then
                  .FileName = CStr(sdr(sdr.GetOrdinal("FileName")))
               End If
               If Not sdr.IsDBNull(sdr.GetOrdinal("UpdateOrder")) Then
                  .UpdateOrder = CInt(sdr(sdr.GetOrdinal("UpdateOrder")))
               End If
               If Not sdr.IsDBNull(sdr.GetOrdinal("UseTransaction")) Then
                  .UseTransaction = CBool(sdr(sdr.GetOrdinal("UseTransaction")))
               End If

               .ResetDirty()
            End With

            ' The same duplicate-key rule as the text-query constructor applies here.
            Add(row.DetailID, row)
         Loop

      Catch ex As Exception
         Exception = ex
      Finally
         Try
            sdr.Close()
         Catch ex As Exception
            'do nothing.
         End Try

         Try
            cnn.Close()
         Catch ex As Exception
            'do noting.
         End Try

      End Try
   End Sub

   ' Returns is the given database name is already present in a version.
   Public Function ContainsDatabaseName(ByVal DbName As String) As Boolean
      Dim drc As Boolean = False

      For Each key As Integer In Keys
         ' The comparison ignores case, so "Master" matches a stored "master". It stops at the
         ' first match.
         If Me(key).DatabaseName.ToLower = DbName.ToLower Then
            drc = True
            Exit For
         End If
      Next

      Return drc
   End Function

End Class

''' <summary>
''' One tblServerUpdateDetail row. Values live in private fields, and each field has a dirty flag
''' that its property setter sets.
''' </summary>
Public Class clstblServerUpdateDetail_row
   ''' <summary>
   ''' Holds the last failure from a constructor, Insert, Update or Delete. Each of these sets it to
   ''' Nothing before doing any work.
   ''' </summary>
   Public Exception As Exception

   Public Sub New()
      Exception = Nothing
      ' -1 and String.Empty are the defaults that any field keeps when it is never loaded. A
      ' DetailID of -1 means no database row has been read or inserted.
      proDetailID = -1
      proVersionID = -1
      proDatabaseName = String.Empty
      proFileName = String.Empty
      proUpdateOrder = -1
      proUseTransaction = False

      dirtyDetailID = False
      dirtyVersionID = False
      dirtyDatabaseName = False
      dirtyFileName = False
      dirtyUpdateOrder = False
      dirtyUseTransaction = False
   End Sub

   ''' <summary>
   ''' Fetches one row through efs_GETtblServerUpdateDetail. If the procedure returns no rows, all
   ''' fields keep their defaults and Exception stays Nothing, so DetailID = -1 is how a caller can
   ''' tell that no row was found.
   ''' </summary>
   Public Sub New(ByVal DetailID As Integer)
      Exception = Nothing
      proDetailID = -1
      proVersionID = -1
      proDatabaseName = String.Empty
      proFileName = String.Empty
      proUpdateOrder = -1
      proUseTransaction = False

      dirtyDetailID = False
      dirtyVersionID = False
      dirtyDatabaseName = False
      dirtyFileName = False
      dirtyUpdateOrder = False
      dirtyUseTransaction = False

      Exception = Nothing
      Dim cnn As SqlConnection = Nothing
      Dim sdr As SqlDataReader = Nothing
      Dim prm As SqlParameter = Nothing

      Try
         cnn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)

         If cnn.State <> ConnectionState.Open Then
            Throw New Exception("Can not connect to the database.")
         End If

         Dim cmd As SqlCommand = cnn.CreateCommand()
         prm = New SqlParameter()
         prm.ParameterName = "DetailID"
         prm.SqlDbType = SqlDbType.Int
         prm.SqlValue = DetailID
         cmd.Parameters.Add(prm)
         cmd.CommandText = "efs_GETtblServerUpdateDetail"
         cmd.CommandType = CommandType.StoredProcedure
         sdr = cmd.ExecuteReader()

         If sdr.HasRows Then
            ' Only the first row is read, even if the procedure returns more.
            sdr.Read()
            If Not sdr.IsDBNull(sdr.GetOrdinal("DetailID")) Then
               ' The values are written straight into the backing fields, not through the
               ' properties, so the dirty flags stay False without a call to ResetDirty.
               proDetailID = CInt(sdr(sdr.GetOrdinal("DetailID")))
            End If
            If Not sdr.IsDBNull(sdr.GetOrdinal("VersionID")) Then
               proVersionID = CInt(sdr(sdr.GetOrdinal("VersionID")))
            End If
            If Not sdr.IsDBNull(sdr.GetOrdinal("DatabaseName")) Then
               proDatabaseName = CStr(sdr(sdr.GetOrdinal("DatabaseName")))
            End If
            If Not sdr.IsDBNull(sdr.GetOrdinal("FileName")) Then
               proFileName = CStr(sdr(sdr.GetOrdinal("FileName")))
            End If
            If Not sdr.IsDBNull(sdr.GetOrdinal("UpdateOrder")) Then
               proUpdateOrder = CInt(sdr(sdr.GetOrdinal("UpdateOrder")))
            End If
            If Not sdr.IsDBNull(sdr.GetOrdinal("UseTransaction")) Then
               proUseTransaction = CBool(sdr(sdr.GetOrdinal("UseTransaction")))
            End If

         End If

      Catch ex As Exception
         Exception = ex
      Finally
         Try
            sdr.Close()
         Catch ex As Exception
            'do nothing.
         End Try

         Try
            cnn.Close()
         Catch ex As Exception
            'do noting.
         End Try
      End Try
   End Sub

   Private proDetailID As Integer
   ''' <summary>
   ''' Each setter marks its flag on every assignment, even when the new value equals the old one.
   ''' Setting DetailID to 5 on a row that already holds 5 still makes IsDirty True.
   ''' </summary>
   Public Property DetailID() As Integer
      Get
         Return proDetailID
      End Get
      Set(ByVal Value As Integer)
         proDetailID = Value
         dirtyDetailID = True
      End Set
   End Property

   Private proVersionID As Integer
   Public Property VersionID() As Integer
      Get
         Return proVersionID
      End Get
      Set(ByVal Value As Integer)
         proVersionID = Value
         dirtyVersionID = True
      End Set
   End Property

   Private proDatabaseName As String
   Public Property DatabaseName() As String
      Get
         Return proDatabaseName
      End Get
      Set(ByVal Value As String)
         proDatabaseName = Value
         dirtyDatabaseName = True
      End Set
   End Property

   Private proFileName As String
   Public Property FileName() As String
      Get
         Return proFileName
      End Get
      Set(ByVal Value As String)
         proFileName = Value
         dirtyFileName = True
      End Set
   End Property

   Private proUpdateOrder As Integer
   Public Property UpdateOrder() As Integer
      Get
         Return proUpdateOrder
      End Get
      Set(ByVal Value As Integer)
         proUpdateOrder = Value
         dirtyUpdateOrder = True
      End Set
   End Property

   Private proUseTransaction As Boolean
   Public Property UseTransaction() As Boolean
      Get
         Return proUseTransaction
      End Get
      Set(ByVal Value As Boolean)
         proUseTransaction = Value
         dirtyUseTransaction = True
      End Set
   End Property

   ''' <summary>
   ''' A flag is set only by its property setter, and is cleared by the constructors and by
   ''' ResetDirty.
   ''' </summary>
   Private dirtyDetailID As Boolean
   Private dirtyVersionID As Boolean
   Private dirtyDatabaseName As Boolean
   Private dirtyFileName As Boolean
   Private dirtyUpdateOrder As Boolean
   Private dirtyUseTransaction As Boolean

   Public ReadOnly Property IsDirty() As Boolean
      Get
         ' True if any of the six properties has been assigned since construction or the last
         ' ResetDirty.
         Return dirtyDetailID Or dirtyVersionID Or dirtyDatabaseName Or dirtyFileName Or dirtyUpdateOrder Or dirtyUseTransaction
      End Get
   End Property

   ''' <summary>
   ''' Insert and Update do not call this. A saved row stays dirty until the caller clears it.
   ''' </summary>
   Public Sub ResetDirty()
      dirtyDetailID = False
      dirtyVersionID = False
      dirtyDatabaseName = False
      dirtyFileName = False
      dirtyUpdateOrder = False
      dirtyUseTransaction = False
   End Sub

   ''' <summary>
   ''' Sends every field except DetailID to efs_INStblServerUpdateDetail. The first column of the
   ''' first returned row becomes the new DetailID.
   ''' </summary>
   Public Sub Insert()
      Exception = Nothing
      Dim cnn As SqlConnection = Nothing
      Dim sdr As SqlDataReader = Nothing
      Dim prm As SqlParameter = Nothing

      Try
         cnn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)

         If cnn.State <> ConnectionState.Open Then
            Throw New Exception("Can not connect to the database.")
         End If

         Dim cmd As SqlCommand = cnn.CreateCommand()
         prm = New SqlParameter()
         prm.ParameterName = "VersionID"
         prm.SqlDbType = SqlDbType.Int
         prm.SqlValue = proVersionID
         cmd.Parameters.Add(prm)
         prm = New SqlParameter()
         prm.ParameterName = "DatabaseName"
         prm.SqlDbType = SqlDbType.NVarChar
         prm.SqlValue = proDatabaseName
         cmd.Parameters.Add(prm)
         prm = New SqlParameter()
         prm.ParameterName = "FileName"
         prm.SqlDbType = SqlDbType.NVarChar
         prm.SqlValue = proFileName
         cmd.Parameters.Add(prm)
         prm = New SqlParameter()
         prm.ParameterName = "UpdateOrder"
         prm.SqlDbType = SqlDbType.Int
         prm.SqlValue = proUpdateOrder
         cmd.Parameters.Add(prm)
         prm = New SqlParameter()
         prm.ParameterName = "UseTransaction"
         prm.SqlDbType = SqlDbType.Bit
         prm.SqlValue = proUseTransaction
         cmd.Parameters.Add(prm)
         cmd.CommandText = "efs_INStblServerUpdateDetail"
         cmd.CommandType = CommandType.StoredProcedure
         ' The procedure is run with ExecuteReader, not ExecuteNonQuery, because the new key comes
         ' back as a result row.
         sdr = cmd.ExecuteReader()
         sdr.Read()
         ' If no row comes back, this line throws. The exception lands in Exception and DetailID
         ' keeps its earlier value. The field is written directly, so no dirty flag changes.
         proDetailID = CInt(sdr(0))
      Catch ex As Exception
         Exception = ex
      Finally
         Try
            sdr.Close()
         Catch ex As Exception
            'do nothing.
         End Try

         Try
            cnn.Close()
         Catch ex As Exception
            'do noting.
         End Try

      End Try
   End Sub

   ''' <summary>
   ''' Sends all six fields to efs_UPDtblServerUpdateDetail whether or not they are dirty. DetailID
   ''' identifies the row to change.
   ''' </summary>
   Public Sub Update()
      Exception = Nothing
      Dim cnn As SqlConnection = Nothing
      Dim prm As SqlParameter = Nothing

      Try
         cnn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)

         If cnn.State <> ConnectionState.Open Then
            Throw New Exception("Can not connect to the database.")
         End If

         Dim cmd As SqlCommand = cnn.CreateCommand()
         prm = New SqlParameter()
         prm.ParameterName = "DetailID"
         prm.SqlDbType = SqlDbType.Int
         prm.SqlValue = proDetailID
         cmd.Parameters.Add(prm)
         prm = New SqlParameter()
         prm.ParameterName = "VersionID"
         prm.SqlDbType = SqlDbType.Int
         prm.SqlValue = proVersionID
         cmd.Parameters.Add(prm)
         prm = New SqlParameter()
         prm.ParameterName = "DatabaseName"
         prm.SqlDbType = SqlDbType.NVarChar
         prm.SqlValue = proDatabaseName
         cmd.Parameters.Add(prm)
         prm = New SqlParameter()
         prm.ParameterName = "FileName"
         prm.SqlDbType = SqlDbType.NVarChar
         prm.SqlValue = proFileName
         cmd.Parameters.Add(prm)
         prm = New SqlParameter()
         prm.ParameterName = "UpdateOrder"
         prm.SqlDbType = SqlDbType.Int
         prm.SqlValue = proUpdateOrder
         cmd.Parameters.Add(prm)
         prm = New SqlParameter()
         prm.ParameterName = "UseTransaction"
         prm.SqlDbType = SqlDbType.Bit
         prm.SqlValue = proUseTransaction
         cmd.Parameters.Add(prm)
         cmd.CommandText = "efs_UPDtblServerUpdateDetail"
         cmd.CommandType = CommandType.StoredProcedure
         ' The affected-row count is discarded, so an update whose DetailID matches no row sets no
         ' Exception.
         cmd.ExecuteNonQuery()
      Catch ex As Exception
         Exception = ex
      Finally
         ' Only the connection needs closing here, because Update opens no reader.
         Try
            cnn.Close()
         Catch ex As Exception
            'do noting.
         End Try
      End Try
   End Sub

   ''' <summary>
   ''' Passes only DetailID to efs_DELtblServerUpdateDetail. The object's own field values and dirty
   ''' flags are left as they were.
   ''' </summary>
   Public Sub Delete()
      Exception = Nothing
      Dim cnn As SqlConnection = Nothing
      Dim prm As SqlParameter = Nothing

      Try
         cnn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)

         If cnn.State <> ConnectionState.Open Then
            Throw New Exception("Can not connect to the database.")
         End If

         Dim cmd As SqlCommand = cnn.CreateCommand()
         prm = New SqlParameter()
         prm.ParameterName = "DetailID"
         prm.SqlDbType = SqlDbType.Int
         prm.SqlValue = proDetailID
         cmd.Parameters.Add(prm)
         cmd.CommandText = "efs_DELtblServerUpdateDetail"
         cmd.CommandType = CommandType.StoredProcedure
         ' As in Update, the row count is not checked, so deleting a DetailID that does not exist
         ' reports no error.
         cmd.ExecuteNonQuery()
      Catch ex As Exception
         Exception = ex
      Finally
         Try
            cnn.Close()
         Catch ex As Exception
            'do noting.
         End Try
      End Try
   End Sub
End Class
