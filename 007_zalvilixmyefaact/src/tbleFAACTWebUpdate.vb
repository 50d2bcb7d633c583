' Reads and writes update version records in the tbleFAACTWebUpdate table using inline
' parameterized SQL. The row class loads one record by VersionId or inserts a new one from its
' fields. The collection class loads every record for one major version into a dictionary keyed by
' VersionId, and it remembers the last key read so GetCurrentVersion can return that row. Errors
' are not thrown but stored in each object's public Exception field, and every database call opens
' and closes its own connection.
Imports System.Data.SqlClient
Imports System.IO.Compression
Imports System.Net.Mail

Public Class clstbleFAACTWebUpdate_row
    Public Exception As Exception = Nothing
    ''' <summary>
    ''' Fields start at sentinels (-1, empty string, 1/1/1990); when no record matches the loading
    ''' constructor, they stay that way and Exception remains Nothing.
    ''' </summary>
    Private proVersionId As Integer = -1
    Private proVersion As String = String.Empty
    Private proVersionMajor As Integer = -1
    Private proVersionMinor1 As Integer = -1
    Private proVersionMinor2 As Integer = -1
    Private proVersionMinor3 As Integer = -1
    Private proReleased As Date = #1/1/1990#

    Public Sub New()
    End Sub

    Public Sub New(ByVal VersionId As Integer)
        Exception = Nothing


        Dim cn As SqlConnection = Nothing
        Dim cm As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        Dim pm As SqlParameter = Nothing


        Try


            cn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            cm = cn.CreateCommand
            pm = New SqlParameter
            pm.ParameterName = "VersionId"
            pm.SqlDbType = SqlDbType.Int
            pm.SqlValue = VersionId
            cm.Parameters.Add(pm)
            cm.CommandText = "SELECT * FROM tbleFAACTWebUpdate WHERE VersionId = @VersionId"
            cm.CommandType = CommandType.Text

            dr = cm.ExecuteReader

            If dr.HasRows Then

                dr.Read()

                ' Columns are assigned without a DBNull test, so a NULL in any of them raises a
                ' conversion error that ends up in Exception, with the fields before it already
                ' filled.
                Me.proVersionId = dr.Item(dr.GetOrdinal("VersionId"))
                Me.proVersion = dr.Item(dr.GetOrdinal("Version"))
                Me.proVersionMajor = dr.Item(dr.GetOrdinal("VersionMajor"))
                Me.proVersionMinor1 = dr.Item(dr.GetOrdinal("VersionMinor1"))
                Me.proVersionMinor2 = dr.Item(dr.GetOrdinal("VersionMinor2"))
                Me.proVersionMinor3 = dr.Item(dr.GetOrdinal("VersionMinor3"))
                Me.proReleased = dr.Item(dr.GetOrdinal("Released"))

            End If

            Exit Sub
        Catch ex As Exception
            Me.Exception = ex
        Finally

            ' dr stays Nothing if the failure came before ExecuteReader; the empty Catch lets the
            ' connection close still run.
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

    Public Property VersionId() As Integer
        Get
            Return proVersionId
        End Get
        Set(ByVal value As Integer)
            proVersionId = value
        End Set
    End Property

    Public Property Version() As String
        Get
            Return proVersion
        End Get
        Set(ByVal value As String)
            proVersion = value
        End Set
    End Property


    Public Property VersionMajor() As Integer
        Get
            Return proVersionMajor
        End Get
        Set(ByVal value As Integer)
            proVersionMajor = value
        End Set
    End Property

    Public Property VersionMinor1() As Integer
        Get
            Return proVersionMinor1
        End Get
        Set(ByVal value As Integer)
            proVersionMinor1 = value
        End Set
    End Property

    Public Property VersionMinor2() As Integer
        Get
            Return proVersionMinor2
        End Get
        Set(ByVal value As Integer)
            proVersionMinor2 = value
        End Set
    End Property

    Public Property VersionMinor3() As Integer
        Get
            Return proVersionMinor3
        End Get
        Set(ByVal value As Integer)
            proVersionMinor3 = value
        End Set
    End Property

    Public Property Released() As Date
        Get
            Return proReleased
        End Get
        Set(ByVal value As Date)
            proReleased = value
        End Set
    End Property

    ''' <summary>
    ''' Inserts Version, the major part, the three minor parts and Released; VersionId is not sent
    ''' and not read back, so this object's VersionId is unchanged afterwards.
    ''' </summary>
    Public Sub Insert()
        Exception = Nothing

        Dim cn As SqlConnection = Nothing
        Dim cm As SqlCommand = Nothing
        Dim pm As SqlParameter = Nothing


        Try

            cn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            cm = cn.CreateCommand
            pm = New SqlParameter
            pm.ParameterName = "Version"
            pm.SqlDbType = SqlDbType.NVarChar
            pm.SqlValue = proVersion
            cm.Parameters.Add(pm)
            pm = New SqlParameter
            pm.ParameterName = "VersionMajor"
            pm.SqlDbType = SqlDbType.Int
            pm.SqlValue = proVersionMajor
            cm.Parameters.Add(pm)
            pm = New SqlParameter
            pm.ParameterName = "VersionMinor1"
            pm.SqlDbType = SqlDbType.Int
            pm.SqlValue = proVersionMinor1
            cm.Parameters.Add(pm)
            pm = New SqlParameter
            pm.ParameterName = "VersionMinor2"
            pm.SqlDbType = SqlDbType.Int
            pm.SqlValue = proVersionMinor2
            cm.Parameters.Add(pm)
            pm = New SqlParameter
            pm.ParameterName = "VersionMinor3"
            pm.SqlDbType = SqlDbType.Int
            pm.SqlValue = proVersionMinor3
            cm.Parameters.Add(pm)
            pm = New SqlParameter
            pm.ParameterName = "Released"
            pm.SqlDbType = SqlDbType.DateTime
            pm.SqlValue = proReleased
            cm.Parameters.Add(pm)
            cm.CommandTimeout = 120 'seconds
            cm.CommandText = "INSERT INTO tbleFAACTWebUpdate (Version, VersionMajor, VersionMinor1, VersionMinor2, VersionMinor3, Released) VALUES (@Version, @VersionMajor, @VersionMinor1, @VersionMinor2, @VersionMinor3, @Released)"
            cm.CommandType = CommandType.Text
            cm.ExecuteNonQuery()

            Exit Sub
        Catch ex As Exception
            Me.Exception = ex
        Finally

            Try
                cn.Close()
            Catch ex As Exception

            End Try
        End Try
    End Sub

End Class

''' <summary>
''' A dictionary of version rows keyed by VersionId, plus the key of the last row loaded.
''' </summary>
Public Class clstbleFAACTWebUpdate
    Inherits Dictionary(Of Integer, clstbleFAACTWebUpdate_row)

    Public Exception As Exception = Nothing
    ''' <summary>
    ''' Set to each row's VersionId as that row is added; it stays -1 when nothing was loaded or the
    ''' parameterless constructor was used.
    ''' </summary>
    Private proCurrentVersionKey As Integer = -1

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Loads all records whose VersionMajor equals MajorVersion, in VersionID order. Because the
    ''' rows arrive sorted, the last one read has the highest VersionID, and that key is kept: for
    ''' VersionIds 3, 7 and 9, the current key ends as 9.
    ''' </summary>
    Public Sub New(ByVal MajorVersion As Integer)
        Exception = Nothing

        Dim cn As SqlConnection = Nothing
        Dim cm As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        Try


            cn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            cm = cn.CreateCommand
            cm.CommandTimeout = 120 'seconds
            cm.CommandText = "SELECT * FROM tbleFAACTWebUpdate WHERE VersionMajor = @MajorVersion ORDER BY VersionID"
            cm.CommandType = CommandType.Text
            cm.Parameters.Add("@MajorVersion", SqlDbType.Int).Value = MajorVersion
            dr = cm.ExecuteReader

            If dr.HasRows Then

                While dr.Read
                    Dim clsUpdate As New clstbleFAACTWebUpdate_row
                    clsUpdate.VersionId = dr.Item(dr.GetOrdinal("VersionId"))
                    clsUpdate.Version = dr.Item(dr.GetOrdinal("Version"))
                    clsUpdate.VersionMajor = dr.Item(dr.GetOrdinal("VersionMajor"))
                    clsUpdate.VersionMinor1 = dr.Item(dr.GetOrdinal("VersionMinor1"))
                    clsUpdate.VersionMinor2 = dr.Item(dr.GetOrdinal("VersionMinor2"))
                    clsUpdate.VersionMinor3 = dr.Item(dr.GetOrdinal("VersionMinor3"))
                    clsUpdate.Released = dr.Item(dr.GetOrdinal("Released"))
                    ' Dictionary.Add throws on a repeated key; the Catch then records the error,
                    ' and the rows added so far stay in the collection.
                    Me.Add(clsUpdate.VersionId, clsUpdate)
                    proCurrentVersionKey = clsUpdate.VersionId
                End While

            End If

            Exit Sub
        Catch ex As Exception
            Me.Exception = ex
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
    ''' Returns the row for the remembered key. With no rows loaded the key is -1, which isn't in
    ''' the dictionary, so the indexer throws KeyNotFoundException to the caller instead of setting
    ''' Exception.
    ''' </summary>
    Public Function GetCurrentVersion() As clstbleFAACTWebUpdate_row
        Return Item(proCurrentVersionKey)
    End Function

End Class
