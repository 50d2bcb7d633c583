Imports zalvilix.sql

''' <summary>
''' Wraps one row of a caller-supplied DataTable as typed purchase properties and holds two child
''' objects loaded per customer. Connection-string builders read the first activation company-file
''' entry, and a Compress/Decompress pair flattens everything into one delimited string. Errors
''' never escape the accessors: each one is caught and kept in the public Exception field.
''' </summary>
<Serializable()> _
Public Class CustomerPurchasesItem
    ''' <summary>
    ''' Holds the most recent error caught by an accessor, by UpdateSource or by
    ''' GetConnectionString. Getters and setters never clear it, so only the parameterised
    ''' constructor and UpdateSource reset it to Nothing, and an old error can outlive later
    ''' successful calls.
    ''' </summary>
    Public Exception As Exception = Nothing
    ''' <summary>
    ''' Filled by Load_ActivationCompanyFile or Decompress. Every connection-string method indexes
    ''' it with GetKey(1), so it must be loaded before any of them is called.
    ''' </summary>
    Public ActivationCompanyFile As ActivationCompanyFile = Nothing
    Public ActivationWorkstation As ActivationWorkstation = Nothing
    ''' <summary>
    ''' The table is held by reference, not copied, so every setter writes straight into the
    ''' caller's DataTable row.
    ''' </summary>
    Private proParent As DataTable = Nothing
    ''' <summary>
    ''' Starts at -1. With the parameterless constructor proParent stays Nothing, so every getter
    ''' lands in its Catch and returns its default, and every setter records the error in Exception.
    ''' </summary>
    Private proRowIndex As Integer = -1
    ''' <summary>
    ''' Cache for GetConnectionString, where empty means not yet computed. Nothing resets it, so
    ''' reloading ActivationCompanyFile keeps the server string computed earlier.
    ''' </summary>
    Private proConnectionString As String = String.Empty

    ''' <summary>
    ''' Creates an item with no table row behind it; its column properties can only return their
    ''' default values.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Binds to row RowIndex of Parent without checking the index, so a bad index shows up later as
    ''' an error recorded by the first accessor. With Load_Children True both children load at once,
    ''' using the CustomerID read from that row.
    ''' </summary>
    Public Sub New(ByRef Parent As DataTable, ByVal RowIndex As Integer, Optional ByVal Load_Children As Boolean = False)
        Exception = Nothing
        proParent = Parent
        proRowIndex = RowIndex

        ' Both loads depend only on CustomerID, so a row whose CustomerID is null or whose table
        ' lacks that column queries with -1.
        If Load_Children Then
            Load_ActivationCompanyFile()
            Load_ActivationWorkstation()
        End If
    End Sub

#Region "Columns"
#Region "Column CustomerID"
    ''' <summary>
    ''' A missing column or a DBNull cell gives -1; otherwise the cell is converted implicitly to
    ''' Integer. A stored -1 cannot be told apart from null.
    ''' </summary>
    Public Property CustomerID As Integer
        Get
            Try
                ' Checking Columns.Contains first lets the class wrap tables selected with fewer
                ' columns without raising an error.
                If proParent.Columns.Contains("CustomerID") Then
                    If proParent.Rows(proRowIndex).IsNull("CustomerID") Then
                        Return -1
                    Else
                        ' The cell comes back as Object and is converted to Integer on return; a
                        ' non-numeric value throws into the Catch below.
                        Return proParent.Rows(proRowIndex)("CustomerID")
                    End If
                Else
                    Return -1
                End If
            Catch ex As Exception
                ' The error is stored, not rethrown, so callers must inspect Exception to tell a
                ' failure from a null cell.
                Exception = ex
                Return -1
            End Try
        End Get
        Set(ByVal Value As Integer)
            Try
                ' The setter skips the column check, so writing to a table without this column
                ' throws an ArgumentException, which is caught and stored.
                proParent.Rows(proRowIndex)("CustomerID") = Value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
#End Region

#Region "Column ProductID"
    ''' <summary>
    ''' Same rule as CustomerID: -1 stands for a null cell, a missing column or a failed read.
    ''' </summary>
    Public Property ProductID As Integer
        Get
            Try
                If proParent.Columns.Contains("ProductID") Then
                    If proParent.Rows(proRowIndex).IsNull("ProductID") Then
                        Return -1
                    Else
                        Return proParent.Rows(proRowIndex)("ProductID")
                    End If
                Else
                    Return -1
                End If
            Catch ex As Exception
                Exception = ex
                Return -1
            End Try
        End Get
        Set(ByVal Value As Integer)
            Try
                proParent.Rows(proRowIndex)("ProductID") = Value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
#End Region

#Region "Column PurchaseDate"
    ''' <summary>
    ''' Dates use 1 January 1990 as the no-value marker for a null cell, a missing column or a
    ''' failed read.
    ''' </summary>
    Public Property PurchaseDate As Date
        Get
            Try
                If proParent.Columns.Contains("PurchaseDate") Then
                    If proParent.Rows(proRowIndex).IsNull("PurchaseDate") Then
                        Return New Date(1990, 1, 1)
                    Else
                        ' A DateTime cell is returned as Date with no further conversion.
                        Return proParent.Rows(proRowIndex)("PurchaseDate")
                    End If
                Else
                    Return New Date(1990, 1, 1)
                End If
            Catch ex As Exception
                Exception = ex
                Return New Date(1990, 1, 1)
            End Try
        End Get
        Set(ByVal Value As Date)
            Try
                proParent.Rows(proRowIndex)("PurchaseDate") = Value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
#End Region

#Region "Column MaintPaidDate"
    ''' <summary>
    ''' Returns the same 1990 marker as PurchaseDate when the cell is null, absent or unreadable.
    ''' </summary>
    Public Property MaintPaidDate As Date
        Get
            Try
                If proParent.Columns.Contains("MaintPaidDate") Then
                    If proParent.Rows(proRowIndex).IsNull("MaintPaidDate") Then
                        Return New Date(1990, 1, 1)
                    Else
                        Return proParent.Rows(proRowIndex)("MaintPaidDate")
                    End If
                Else
                    Return New Date(1990, 1, 1)
                End If
            Catch ex As Exception
                Exception = ex
                Return New Date(1990, 1, 1)
            End Try
        End Get
        Set(ByVal Value As Date)
            Try
                proParent.Rows(proRowIndex)("MaintPaidDate") = Value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
#End Region

#Region "Column MaintPaidThruDate"
    ''' <summary>
    ''' Returns the 1990 marker on a null cell, a missing column or an error, and that marker sorts
    ''' before any real later date.
    ''' </summary>
    Public Property MaintPaidThruDate As Date
        Get
            Try
                If proParent.Columns.Contains("MaintPaidThruDate") Then
                    If proParent.Rows(proRowIndex).IsNull("MaintPaidThruDate") Then
                        Return New Date(1990, 1, 1)
                    Else
                        Return proParent.Rows(proRowIndex)("MaintPaidThruDate")
                    End If
                Else
                    Return New Date(1990, 1, 1)
                End If
            Catch ex As Exception
                Exception = ex
                Return New Date(1990, 1, 1)
            End Try
        End Get
        Set(ByVal Value As Date)
            Try
                proParent.Rows(proRowIndex)("MaintPaidThruDate") = Value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
#End Region

#Region "Column Licenses"
    ''' <summary>
    ''' Returns -1 when there is no value, so a test such as Licenses &gt; 0 treats a null cell the
    ''' same as no licences.
    ''' </summary>
    Public Property Licenses As Integer
        Get
            Try
                If proParent.Columns.Contains("Licenses") Then
                    If proParent.Rows(proRowIndex).IsNull("Licenses") Then
                        Return -1
                    Else
                        Return proParent.Rows(proRowIndex)("Licenses")
                    End If
                Else
                    Return -1
                End If
            Catch ex As Exception
                Exception = ex
                Return -1
            End Try
        End Get
        Set(ByVal Value As Integer)
            Try
                proParent.Rows(proRowIndex)("Licenses") = Value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
#End Region

#Region "Column TrialExpirationDate"
    ''' <summary>
    ''' Null, absent or unreadable cells give the 1990 marker, like the other date columns.
    ''' </summary>
    Public Property TrialExpirationDate As Date
        Get
            Try
                If proParent.Columns.Contains("TrialExpirationDate") Then
                    If proParent.Rows(proRowIndex).IsNull("TrialExpirationDate") Then
                        Return New Date(1990, 1, 1)
                    Else
                        Return proParent.Rows(proRowIndex)("TrialExpirationDate")
                    End If
                Else
                    Return New Date(1990, 1, 1)
                End If
            Catch ex As Exception
                Exception = ex
                Return New Date(1990, 1, 1)
            End Try
        End Get
        Set(ByVal Value As Date)
            Try
                proParent.Rows(proRowIndex)("TrialExpirationDate") = Value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
#End Region

#Region "Column LicensingAcceptedDate"
    ''' <summary>
    ''' Uses the same Date default as the other date columns.
    ''' </summary>
    Public Property LicensingAcceptedDate As Date
        Get
            Try
                If proParent.Columns.Contains("LicensingAcceptedDate") Then
                    If proParent.Rows(proRowIndex).IsNull("LicensingAcceptedDate") Then
                        Return New Date(1990, 1, 1)
                    Else
                        Return proParent.Rows(proRowIndex)("LicensingAcceptedDate")
                    End If
                Else
                    Return New Date(1990, 1, 1)
                End If
            Catch ex As Exception
                Exception = ex
                Return New Date(1990, 1, 1)
            End Try
        End Get
        Set(ByVal Value As Date)
            Try
                proParent.Rows(proRowIndex)("LicensingAcceptedDate") = Value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
#End Region

#Region "Column LicensingAcceptedBy"
    ''' <summary>
    ''' An Integer column with the -1 default for null, missing or unreadable values.
    ''' </summary>
    Public Property LicensingAcceptedBy As Integer
        Get
            Try
                If proParent.Columns.Contains("LicensingAcceptedBy") Then
                    If proParent.Rows(proRowIndex).IsNull("LicensingAcceptedBy") Then
                        Return -1
                    Else
                        Return proParent.Rows(proRowIndex)("LicensingAcceptedBy")
                    End If
                Else
                    Return -1
                End If
            Catch ex As Exception
                Exception = ex
                Return -1
            End Try
        End Get
        Set(ByVal Value As Integer)
            Try
                proParent.Rows(proRowIndex)("LicensingAcceptedBy") = Value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
#End Region

#Region "Column EID"
    ''' <summary>
    ''' An Integer column where -1 means null, missing or unreadable.
    ''' </summary>
    Public Property EID As Integer
        Get
            Try
                If proParent.Columns.Contains("EID") Then
                    If proParent.Rows(proRowIndex).IsNull("EID") Then
                        Return -1
                    Else
                        Return proParent.Rows(proRowIndex)("EID")
                    End If
                Else
                    Return -1
                End If
            Catch ex As Exception
                Exception = ex
                Return -1
            End Try
        End Get
        Set(ByVal Value As Integer)
            Try
                proParent.Rows(proRowIndex)("EID") = Value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
#End Region

#Region "Column CouponCode"
    ''' <summary>
    ''' String columns fall back to an empty string, so a null cell and a stored empty string look
    ''' the same.
    ''' </summary>
    Public Property CouponCode As String
        Get
            Try
                If proParent.Columns.Contains("CouponCode") Then
                    If proParent.Rows(proRowIndex).IsNull("CouponCode") Then
                        Return ""
                    Else
                        ' The cell is converted implicitly to String on return.
                        Return proParent.Rows(proRowIndex)("CouponCode")
                    End If
                Else
                    Return ""
                End If
            Catch ex As Exception
                Exception = ex
                Return ""
            End Try
        End Get
        Set(ByVal Value As String)
            Try
                proParent.Rows(proRowIndex)("CouponCode") = Value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
#End Region

#Region "Column OrderNumber"
    ''' <summary>
    ''' An Integer column with the -1 default.
    ''' </summary>
    Public Property OrderNumber As Integer
        Get
            Try
                If proParent.Columns.Contains("OrderNumber") Then
                    If proParent.Rows(proRowIndex).IsNull("OrderNumber") Then
                        Return -1
                    Else
                        Return proParent.Rows(proRowIndex)("OrderNumber")
                    End If
                Else
                    Return -1
                End If
            Catch ex As Exception
                Exception = ex
                Return -1
            End Try
        End Get
        Set(ByVal Value As Integer)
            Try
                proParent.Rows(proRowIndex)("OrderNumber") = Value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
#End Region

#Region "Column Quantity"
    ''' <summary>
    ''' An Integer column where -1 means no value.
    ''' </summary>
    Public Property Quantity As Integer
        Get
            Try
                If proParent.Columns.Contains("Quantity") Then
                    If proParent.Rows(proRowIndex).IsNull("Quantity") Then
                        Return -1
                    Else
                        Return proParent.Rows(proRowIndex)("Quantity")
                    End If
                Else
                    Return -1
                End If
            Catch ex As Exception
                Exception = ex
                Return -1
            End Try
        End Get
        Set(ByVal Value As Integer)
            Try
                proParent.Rows(proRowIndex)("Quantity") = Value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
#End Region

#Region "Column AdditionalParticipant"
    ''' <summary>
    ''' An Integer column; -1 covers null, a missing column and read errors alike.
    ''' </summary>
    Public Property AdditionalParticipant As Integer
        Get
            Try
                If proParent.Columns.Contains("AdditionalParticipant") Then
                    If proParent.Rows(proRowIndex).IsNull("AdditionalParticipant") Then
                        Return -1
                    Else
                        Return proParent.Rows(proRowIndex)("AdditionalParticipant")
                    End If
                Else
                    Return -1
                End If
            Catch ex As Exception
                Exception = ex
                Return -1
            End Try
        End Get
        Set(ByVal Value As Integer)
            Try
                proParent.Rows(proRowIndex)("AdditionalParticipant") = Value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
#End Region

#Region "Column Subscription"
    ''' <summary>
    ''' A String column whose default is the empty string.
    ''' </summary>
    Public Property Subscription As String
        Get
            Try
                If proParent.Columns.Contains("Subscription") Then
                    If proParent.Rows(proRowIndex).IsNull("Subscription") Then
                        Return ""
                    Else
                        Return proParent.Rows(proRowIndex)("Subscription")
                    End If
                Else
                    Return ""
                End If
            Catch ex As Exception
                Exception = ex
                Return ""
            End Try
        End Get
        Set(ByVal Value As String)
            Try
                proParent.Rows(proRowIndex)("Subscription") = Value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
#End Region

#End Region

    ''' <summary>
    ''' AcceptChanges only marks this row's pending edits as accepted in memory (RowState becomes
    ''' Unchanged). It sends nothing to a database, and a later DataAdapter update finds no changes
    ''' for this row.
    ''' </summary>
    Public Sub UpdateSource()
        ' Clearing first means Exception afterwards reflects only this call.
        Exception = Nothing

        Try
            proParent.Rows(proRowIndex).AcceptChanges()
        Catch ex As Exception
            Exception = ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns "address,port" for the first company-file entry and caches it. ServerID 0 always
    ''' picks the internal address. Any other ServerID picks the internal address only when the
    ''' user's domain name, lowercased, equals "apphosting", and the external one otherwise.
    ''' Example: internal address A with port 1433 gives "A,1433".
    ''' </summary>
    Public Function GetConnectionString() As String
        Dim ConnectionString As String = String.Empty

        Try
            ' An empty cache means compute now. An empty result cannot be told from not computed,
            ' so a failed build is retried on the next call.
            If proConnectionString.Length = 0 Then
                Dim ServerID As Integer = Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).ServerID
                If ServerID = 0 Then
                    ConnectionString = Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).InternalIPV4Addr & "," & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).PortNumber
                Else
                    If System.Environment.UserDomainName.ToLower = "apphosting" Then
                        ConnectionString = Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).InternalIPV4Addr & "," & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).PortNumber
                    Else
                        ConnectionString = Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).ExternalIPV4Addr & "," & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).PortNumber
                    End If
                End If

                ' The value is cached only after a successful build; an exception skips this line
                ' and leaves the cache empty.
                proConnectionString = ConnectionString
            Else
                ConnectionString = proConnectionString
            End If
        Catch ex As Exception
            ' On failure the method returns an empty string and records the error.
            Exception = ex
        End Try

        Return ConnectionString
    End Function

    ''' <summary>
    ''' Builds a SQLOLEDB string for the internal address. For ServerID above zero, a database name
    ''' starting with efaact in any case gets CustomerID and SQLInstanceID prefixed, keeping the
    ''' caller's casing: CustomerID 42, SQLInstanceID 3 and EfaAct_Data give 42_3_EfaAct_Data.
    ''' </summary>
    Public Function GET_Oledb_ConnectionString_Internal(ByVal DatabaseName As String) As String
        Dim ConnectionString As String = String.Empty

        Try
            ' And does not short-circuit, so both sides always run; a Nothing DatabaseName throws
            ' here and the method returns an empty string.
            If Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).ServerID > 0 And DatabaseName.ToLower Like "efaact*" Then
                DatabaseName = Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).CustomerID & "_" & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).SQLInstanceID & "_" & DatabaseName
            End If
            ' Credentials are passed inside Extended Properties as UID and PWD, next to the server
            ' and database.
            ConnectionString = "Provider=SQLOLEDB;Server=" & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).InternalIPV4Addr & "," & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).PortNumber & ";Database=" & DatabaseName & ";Persist Security Info=True;Extended Properties=UID=" & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).SQLUserName & ";PWD=" & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).SQLPassword & ";"
        Catch ex As Exception

        End Try

        ' A failure leaves ConnectionString empty and, unlike GetConnectionString, does not set
        ' Exception.
        Return ConnectionString
    End Function

    ''' <summary>
    ''' Same as the internal OLE DB builder except that the server part uses ExternalIPV4Addr.
    ''' </summary>
    Public Function GET_Oledb_ConnectionString_External(ByVal DatabaseName As String) As String
        Dim ConnectionString As String = String.Empty

        Try
            ' Same prefix rule: a ServerID above zero plus an efaact-prefixed name gives
            ' CustomerID_SQLInstanceID_name.
            If Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).ServerID > 0 And DatabaseName.ToLower Like "efaact*" Then
                DatabaseName = Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).CustomerID & "_" & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).SQLInstanceID & "_" & DatabaseName
            End If
            ConnectionString = "Provider=SQLOLEDB;Server=" & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).ExternalIPV4Addr & "," & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).PortNumber & ";Database=" & DatabaseName & ";Persist Security Info=True;Extended Properties=UID=" & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).SQLUserName & ";PWD=" & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).SQLPassword & ";"
        Catch ex As Exception

        End Try

        ' Returns an empty string on any failure, with Exception left unchanged.
        Return ConnectionString
    End Function

    ''' <summary>
    ''' Takes the server part from GetConnectionString, so the internal-or-external choice and its
    ''' cache apply here too.
    ''' </summary>
    Public Function GET_Oledb_ConnectionString_AutoConfig(ByVal DatabaseName As String) As String
        Dim ConnectionString As String = String.Empty

        Try
            If Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).ServerID > 0 And DatabaseName.ToLower Like "efaact*" Then
                DatabaseName = Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).CustomerID & "_" & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).SQLInstanceID & "_" & DatabaseName
            End If
            ' If GetConnectionString fails, the string is still built with an empty server part,
            ' and Exception holds the error.
            ConnectionString = "Provider=SQLOLEDB;Server=" & GetConnectionString() & ";Database=" & DatabaseName & ";Persist Security Info=True;Extended Properties=UID=" & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).SQLUserName & ";PWD=" & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).SQLPassword & ";"
        Catch ex As Exception

        End Try

        Return ConnectionString
    End Function

    ''' <summary>
    ''' SqlClient form using Data Source and Initial Catalog, with MultipleActiveResultSets and
    ''' Encrypt switched on, aimed at the internal address.
    ''' </summary>
    Public Function GET_SqlClient_ConnectionString_Internal(ByVal DatabaseName As String) As String
        Dim ConnectionString As String = String.Empty

        Try
            ' Renames efaact-prefixed databases only when ServerID is above zero; otherwise the
            ' name is used as given.
            If Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).ServerID > 0 And DatabaseName.ToLower Like "efaact*" Then
                DatabaseName = Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).CustomerID & "_" & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).SQLInstanceID & "_" & DatabaseName
            End If
            ConnectionString = "Data Source=" & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).InternalIPV4Addr & "," & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).PortNumber & ";Initial Catalog=" & DatabaseName & ";Persist Security Info=True;MultipleActiveResultSets=True;User ID=" & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).SQLUserName & ";Password=" & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).SQLPassword & ";Encrypt=True;TrustServerCertificate=True;"
        Catch ex As Exception

        End Try

        ' Returns an empty string on failure without setting Exception.
        Return ConnectionString
    End Function

    ''' <summary>
    ''' Same SqlClient keywords as the internal builder, but aimed at ExternalIPV4Addr.
    ''' </summary>
    Public Function GET_SqlClient_ConnectionString_External(ByVal DatabaseName As String) As String
        Dim ConnectionString As String = String.Empty

        Try
            If Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).ServerID > 0 And DatabaseName.ToLower Like "efaact*" Then
                DatabaseName = Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).CustomerID & "_" & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).SQLInstanceID & "_" & DatabaseName
            End If
            ConnectionString = "Data Source=" & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).ExternalIPV4Addr & "," & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).PortNumber & ";Initial Catalog=" & DatabaseName & ";Persist Security Info=True;MultipleActiveResultSets=True;User ID=" & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).SQLUserName & ";Password=" & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).SQLPassword & ";Encrypt=True;TrustServerCertificate=True;"
        Catch ex As Exception

        End Try

        Return ConnectionString
    End Function

    ''' <summary>
    ''' SqlClient form whose Data Source comes from the cached GetConnectionString choice.
    ''' </summary>
    Public Function GET_SqlClient_ConnectionString_AutoConfig(ByVal DatabaseName As String) As String
        Dim ConnectionString As String = String.Empty

        Try
            If Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).ServerID > 0 And DatabaseName.ToLower Like "efaact*" Then
                DatabaseName = Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).CustomerID & "_" & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).SQLInstanceID & "_" & DatabaseName
            End If
            ' An empty GetConnectionString result still produces a full string, with an empty Data
            ' Source value.
            ConnectionString = "Data Source=" & GetConnectionString() & ";Initial Catalog=" & DatabaseName & ";Persist Security Info=True;MultipleActiveResultSets=True;User ID=" & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).SQLUserName & ";Password=" & Me.ActivationCompanyFile(Me.ActivationCompanyFile.GetKey(1)).SQLPassword & ";Encrypt=True;TrustServerCertificate=True;"
        Catch ex As Exception

        End Try

        Return ConnectionString
    End Function

    ''' <summary>
    ''' Replaces ActivationCompanyFile with a new instance filled by a stored procedure keyed on
    ''' this row's CustomerID, sent as an Int parameter. The cached connection string is not
    ''' cleared.
    ''' </summary>
    Public Sub Load_ActivationCompanyFile()
        Dim Parameters As New Parms
        Dim Parameter As Parm

        Parameter = New Parm
        Parameter.Name = "CustomerID"
        Parameter.DataType = SqlDbType.Int
        ' Reads the property, so a null or missing CustomerID is sent as -1.
        Parameter.Value = CustomerID
        Parameters.Add(Parameter)

        ActivationCompanyFile = New ActivationCompanyFile(stored_procedure:="zalvilix_licensing_activationcompanyfile_GETtblActivationCompanyFile",
                                                          command_type:=CommandType.StoredProcedure,
                                                          parms:=Parameters)
    End Sub

    ''' <summary>
    ''' Replaces ActivationWorkstation with a new instance filled the same way, from one Int
    ''' CustomerID parameter.
    ''' </summary>
    Public Sub Load_ActivationWorkstation()
        Dim Parameters As New Parms
        Dim Parameter As Parm

        Parameter = New Parm
        Parameter.Name = "CustomerID"
        Parameter.DataType = SqlDbType.Int
        Parameter.Value = CustomerID
        Parameters.Add(Parameter)

        ActivationWorkstation = New ActivationWorkstation(CommandText:="zalvilix_licensing_activationworkstation_GETtblActivationWorkstation",
                                                          CommandType:=CommandType.StoredProcedure,
                                                          parms:=Parameters)
    End Sub

    ''' <summary>
    ''' Writes each property as its name, Chr(191), its value and Chr(192), ends with Exception and
    ''' no trailing Chr(192), then appends Chr(197) and each child's own Compress output. Decompress
    ''' relies on this order of the three Chr(197) segments.
    ''' </summary>
    Public Function Compress() As String
        '//******************************************************************************
        '//** Compress Routine
        '//******************************************************************************
        Dim WorkingString As String = String.Empty
        ' Captured before any property is read, so errors raised by those reads during this call
        ' are not in the output.
        Dim ExceptionString As String = String.Empty

        If Not Exception Is Nothing Then
            ExceptionString = Exception.ToString()
        End If

        '//******************************************************************************
        '//** Compress
        '//******************************************************************************
        WorkingString &= "CustomerID" & Chr(191) & CustomerID.ToString & Chr(192)
        WorkingString &= "ProductID" & Chr(191) & ProductID.ToString & Chr(192)
        ' Date.ToString uses the current culture, and Decompress converts it back with the current
        ' culture, so both ends need matching culture settings.
        WorkingString &= "PurchaseDate" & Chr(191) & PurchaseDate.ToString & Chr(192)
        WorkingString &= "MaintPaidDate" & Chr(191) & MaintPaidDate.ToString & Chr(192)
        WorkingString &= "MaintPaidThruDate" & Chr(191) & MaintPaidThruDate.ToString & Chr(192)
        WorkingString &= "Licenses" & Chr(191) & Licenses.ToString & Chr(192)
        WorkingString &= "TrialExpirationDate" & Chr(191) & TrialExpirationDate.ToString & Chr(192)
        WorkingString &= "LicensingAcceptedDate" & Chr(191) & LicensingAcceptedDate.ToString & Chr(192)
        WorkingString &= "LicensingAcceptedBy" & Chr(191) & LicensingAcceptedBy.ToString & Chr(192)
        WorkingString &= "EID" & Chr(191) & EID.ToString & Chr(192)
        ' Strings are written raw, so values must not contain Chr(191), Chr(192) or Chr(197), or
        ' the splits in Decompress shift.
        WorkingString &= "CouponCode" & Chr(191) & CouponCode & Chr(192)
        WorkingString &= "OrderNumber" & Chr(191) & OrderNumber.ToString & Chr(192)
        WorkingString &= "Quantity" & Chr(191) & Quantity.ToString & Chr(192)
        WorkingString &= "AdditionalParticipant" & Chr(191) & AdditionalParticipant.ToString & Chr(192)
        WorkingString &= "Subscription" & Chr(191) & Subscription & Chr(192)
        ' With no Chr(192) after the last pair, the split in Decompress yields no empty trailing
        ' entry.
        WorkingString &= "Exception" & Chr(191) & ExceptionString

        ' Both children must already be set here, by Load_Children, the Load_ methods or
        ' Decompress.
        WorkingString &= Chr(197) & ActivationCompanyFile.Compress
        WorkingString &= Chr(197) & ActivationWorkstation.Compress

        Return WorkingString
    End Function

    ''' <summary>
    ''' Reverses Compress by assigning through the property setters, which write into the bound row;
    ''' an unbound item records an error in each setter.
    ''' </summary>
    Public Sub Decompress(ByVal Value As String)
        ' An empty input leaves the item and its children unchanged.
        If Value.Length > 0 Then
            Dim Items As String() = Value.Split(Chr(197))

            ' Segment 0 holds this item's pairs; segments 1 and 2 belong to the two children.
            Dim Properties As String() = Items(0).Split(Chr(192))
            For i = 0 To Properties.Length - 1
                ' Example: "Licenses" & Chr(191) & "5" splits into {"Licenses", "5"}, and the
                ' assignment converts "5" to the Integer 5.
                Dim AddProperty As String() = Properties(i).Split(Chr(191))
                ' Names that match no case are skipped silently.
                Select Case AddProperty(0)
                    Case "CustomerID" : CustomerID = AddProperty(1)
                    Case "ProductID" : ProductID = AddProperty(1)
                    Case "PurchaseDate" : PurchaseDate = AddProperty(1)
                    Case "MaintPaidDate" : MaintPaidDate = AddProperty(1)
                    Case "MaintPaidThruDate" : MaintPaidThruDate = AddProperty(1)
                    Case "Licenses" : Licenses = AddProperty(1)
                    Case "TrialExpirationDate" : TrialExpirationDate = AddProperty(1)
                    Case "LicensingAcceptedDate" : LicensingAcceptedDate = AddProperty(1)
                    Case "LicensingAcceptedBy" : LicensingAcceptedBy = AddProperty(1)
                    Case "EID" : EID = AddProperty(1)
                    Case "CouponCode" : CouponCode = AddProperty(1)
                    Case "OrderNumber" : OrderNumber = AddProperty(1)
                    Case "Quantity" : Quantity = AddProperty(1)
                    Case "AdditionalParticipant" : AdditionalParticipant = AddProperty(1)
                    Case "Subscription" : Subscription = AddProperty(1)
                    ' Rebuilt as a plain Exception whose message is the whole earlier ToString
                    ' text, so the original type and stack trace are not restored.
                    Case "Exception" : If AddProperty(1).Length > 0 Then Exception = New Exception(AddProperty(1))
                End Select
            Next

            ' New child instances are created before their own Decompress, discarding any children
            ' loaded earlier.
            ActivationCompanyFile = New ActivationCompanyFile : ActivationCompanyFile.Decompress(Items(1))
            ActivationWorkstation = New ActivationWorkstation : ActivationWorkstation.Decompress(Items(2))
        End If
    End Sub
End Class
