' Loads the MIME type table from the support database into a dictionary keyed by extension, where
' each value is a MimeTypeItem that reads its own row of the shared DT table. The constructor
' reports failure through the public Exception field instead of throwing, so callers must check
' that field after construction. Clone produces an independent copy by serialization.
Imports System.Data.SqlClient
Imports SqlParameter = System.Data.SqlClient.SqlParameter
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports zalvilix.sql

<System.Serializable>
Public Class MimeType
    Inherits Dictionary(Of String, MimeTypeItem)
    Public Exception As Exception = Nothing
    Private DT As New DataTable

    Public Sub New()

        Exception = Nothing

        Dim conn As SqlConnection = Nothing
        Dim cmd, cmd2 As SqlCommand
        Dim dr, dr2 As SqlDataReader
        Dim param As SqlParameter


        Try

            conn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)

            If conn.State <> ConnectionState.Open Then
                If Exception Is Nothing Then
                    Throw New Exception("Can not connect to the database.")

                Else
                    Throw New Exception("Can not connect to the database - " & Exception.Message)

                End If

            End If

            cmd = conn.CreateCommand
            cmd2 = conn.CreateCommand

            'fill the datatable
            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_GETtblMimeType"
            cmd.CommandType = CommandType.StoredProcedure
            dr = cmd.ExecuteReader

            If dr.HasRows Then
                DT.Load(dr)
            End If

            'fill the dictionary 
            cmd2.CommandTimeout = 120
            ' The same procedure runs a second time only to count rows. The counter c starts at
            ' -1, so the first Read gives row 0 of DT, pairing each read with a row that DT.Load
            ' stored in the same order.
            cmd2.CommandText = "efs_GETtblMimeType"
            cmd2.CommandType = CommandType.StoredProcedure
            dr2 = cmd2.ExecuteReader
            If dr2.HasRows Then
                Dim c As Object = -1
                While dr2.Read
                    c += 1

                    Dim item As New MimeTypeItem(DT, c)

                    ' Add throws on a repeated extension, and the catch below records that in
                    ' Exception, so the dictionary keeps only the entries added before the
                    ' duplicate.
                    Me.Add(item.extension, item)

                End While

            End If

        Catch ex As Exception
            Exception = ex

        Finally
            ' Each close has its own Try, so a reader left Nothing by an early failure cannot stop
            ' the connection from closing.
            Try
                dr.Close()

            Catch ex As Exception

            End Try

            Try
                dr2.Close()

            Catch ex As Exception

            End Try

            Try
                conn.Close()

            Catch ex As Exception

            End Try

        End Try


    End Sub

    ''' <summary>
    ''' The base Dictionary deserializes through this constructor, which Clone depends on.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub


    ''' <summary>
    ''' Serializing and deserializing through a memory stream gives a deep copy, so the copied items
    ''' point at a copied table rather than at this instance's DT.
    ''' </summary>
    Public Function Clone() As MimeType

        Dim strm As New MemoryStream
        Dim frmtr As New BinaryFormatter
        frmtr.Serialize(strm, Me)
        strm.Position = 0

        Return frmtr.Deserialize(strm)

    End Function


End Class
