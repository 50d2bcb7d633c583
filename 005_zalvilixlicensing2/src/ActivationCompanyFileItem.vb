''' <summary>
''' Presents one row of a DataTable as a set of typed properties and converts that row to and from a
''' delimited text string. Each property reads its own column of the row. It returns a fixed default
''' when the column is missing, when the cell is DBNull, or when the read throws. Writes go straight
''' into the same DataRow, so the caller's table sees them. No call raises an exception: every
''' failure is stored in the public Exception field instead. Compress walks all properties into a
''' string of name and value pairs, and Decompress parses such a string and pushes each value back
''' through the property setters.
''' </summary>
<Serializable()>
Public Class ActivationCompanyFileItem
    ''' <summary>
    ''' Holds the most recent failure from any property, UpdateSource or Decompress. Getters and
    ''' setters overwrite it but never clear it, so only the constructor and UpdateSource reset it
    ''' to Nothing. Callers should clear or check it around the operation they care about.
    ''' </summary>
    Public Exception As Exception = Nothing
    ''' <summary>
    ''' The table whose row this item reads and writes. The item does not copy the row, so the same
    ''' row object is modified in place.
    ''' </summary>
    Private proParent As DataTable = Nothing
    ''' <summary>
    ''' The row is looked up by this position on every access rather than held as a DataRow. If rows
    ''' are inserted or removed before this index, the item silently points at a different row.
    ''' </summary>
    Private proRowIndex As Integer = -1
    ''' <summary>
    ''' With no table attached, every property access fails inside its Try. Getters then return
    ''' their defaults, and setters only record the NullReferenceException in Exception.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Binds the item to row RowIndex of Parent. The index is not range-checked here, so an
    ''' out-of-range value shows up later as a caught exception on each property access.
    ''' </summary>
    Public Sub New(ByRef Parent As DataTable, ByVal RowIndex As Integer)
        Exception = Nothing
        proParent = Parent
        proRowIndex = RowIndex
    End Sub


    ''' <summary>
    ''' All the properties below share this pattern. The getter checks the column exists, then
    ''' checks for DBNull, then converts the cell. Each of those three failure paths returns the
    ''' same default ("" for strings), so a caller cannot tell a missing column from a null or
    ''' failing cell without inspecting Exception.
    ''' </summary>
    Public Property SQLUserName() As String
        Get
            Try
                ' The column check comes first because indexing a missing column name would throw.
                ' Returning the default here avoids recording an exception for tables that simply
                ' lack this column.
                If proParent.Columns.Contains("SQLUserName") = False Then
                    Return ""
                End If
                ' DBNull cannot be converted to String, so null cells are mapped to the default
                ' before conversion is attempted.
                If proParent.Rows(proRowIndex).IsNull("SQLUserName") Then
                    Return ""
                End If
                ' The cell comes back as Object and is converted implicitly to the property type.
                ' A non-string column value is turned into its string form.
                Return proParent.Rows(proRowIndex)("SQLUserName")
            Catch ex As Exception
                ' The error is recorded rather than rethrown, replacing any earlier value of
                ' Exception.
                Exception = ex
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                ' Unlike the getter, the setter does not check that the column exists. Writing to
                ' a missing column throws ArgumentException, which is caught and only recorded, so
                ' the write is lost. A successful write moves an unchanged row to the Modified
                ' state until UpdateSource runs.
                proParent.Rows(proRowIndex)("SQLUserName") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    Public Property SQLPassword() As String
        Get
            Try
                If proParent.Columns.Contains("SQLPassword") = False Then
                    Return ""
                End If
                If proParent.Rows(proRowIndex).IsNull("SQLPassword") Then
                    Return ""
                End If
                Return proParent.Rows(proRowIndex)("SQLPassword")
            Catch ex As Exception
                Exception = ex
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                proParent.Rows(proRowIndex)("SQLPassword") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Integer properties use -1 as their "no value" result. For example, a DBNull ServerID cell
    ''' reads as -1, and so does a cell holding text that cannot convert to Integer.
    ''' </summary>
    Public Property ServerID() As Integer
        Get
            Try
                If proParent.Columns.Contains("ServerID") = False Then
                    Return -1
                End If
                If proParent.Rows(proRowIndex).IsNull("ServerID") Then
                    Return -1
                End If
                ' An InvalidCastException from the implicit conversion lands in the Catch below,
                ' which also returns -1.
                Return proParent.Rows(proRowIndex)("ServerID")
            Catch ex As Exception
                Exception = ex
                Return -1
            End Try
        End Get
        Set(ByVal value As Integer)
            Try
                proParent.Rows(proRowIndex)("ServerID") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    Public Property SQLInstanceID() As String
        Get
            Try
                If proParent.Columns.Contains("SQLInstanceID") = False Then
                    Return ""
                End If
                If proParent.Rows(proRowIndex).IsNull("SQLInstanceID") Then
                    Return ""
                End If
                Return proParent.Rows(proRowIndex)("SQLInstanceID")
            Catch ex As Exception
                Exception = ex
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                proParent.Rows(proRowIndex)("SQLInstanceID") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Follows the same -1 convention as ServerID, so a real stored value of -1 is
    ''' indistinguishable from a missing one.
    ''' </summary>
    Public Property CustomerID() As Integer
        Get
            Try
                If proParent.Columns.Contains("CustomerID") = False Then
                    Return -1
                End If
                If proParent.Rows(proRowIndex).IsNull("CustomerID") Then
                    Return -1
                End If
                Return proParent.Rows(proRowIndex)("CustomerID")
            Catch ex As Exception
                Exception = ex
                Return -1
            End Try
        End Get
        Set(ByVal value As Integer)
            Try
                proParent.Rows(proRowIndex)("CustomerID") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    Public Property InstanceName() As String
        Get
            Try
                If proParent.Columns.Contains("InstanceName") = False Then
                    Return ""
                End If
                If proParent.Rows(proRowIndex).IsNull("InstanceName") Then
                    Return ""
                End If
                Return proParent.Rows(proRowIndex)("InstanceName")
            Catch ex As Exception
                Exception = ex
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                proParent.Rows(proRowIndex)("InstanceName") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    Public Property IPAddress() As String
        Get
            Try
                If proParent.Columns.Contains("IPAddress") = False Then
                    Return ""
                End If
                If proParent.Rows(proRowIndex).IsNull("IPAddress") Then
                    Return ""
                End If
                Return proParent.Rows(proRowIndex)("IPAddress")
            Catch ex As Exception
                Exception = ex
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                proParent.Rows(proRowIndex)("IPAddress") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    Public Property InternalIPV4Addr() As String
        Get
            Try
                If proParent.Columns.Contains("InternalIPV4Addr") = False Then
                    Return ""
                End If
                If proParent.Rows(proRowIndex).IsNull("InternalIPV4Addr") Then
                    Return ""
                End If
                Return proParent.Rows(proRowIndex)("InternalIPV4Addr")
            Catch ex As Exception
                Exception = ex
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                proParent.Rows(proRowIndex)("InternalIPV4Addr") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    Public Property ExternalIPV4Addr() As String
        Get
            Try
                If proParent.Columns.Contains("ExternalIPV4Addr") = False Then
                    Return ""
                End If
                If proParent.Rows(proRowIndex).IsNull("ExternalIPV4Addr") Then
                    Return ""
                End If
                Return proParent.Rows(proRowIndex)("ExternalIPV4Addr")
            Catch ex As Exception
                Exception = ex
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                proParent.Rows(proRowIndex)("ExternalIPV4Addr") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Exposed as String whatever the column's type. A numeric cell value is converted to text on
    ''' read, and on write the DataRow converts the string to the column type or throws into
    ''' Exception.
    ''' </summary>
    Public Property PortNumber() As String
        Get
            Try
                If proParent.Columns.Contains("PortNumber") = False Then
                    Return ""
                End If
                If proParent.Rows(proRowIndex).IsNull("PortNumber") Then
                    Return ""
                End If
                Return proParent.Rows(proRowIndex)("PortNumber")
            Catch ex As Exception
                Exception = ex
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                proParent.Rows(proRowIndex)("PortNumber") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Date properties return 1 January 1990 for a missing column, a DBNull cell or a failed read.
    ''' Callers can compare against that date to detect "no value".
    ''' </summary>
    Public Property ActivatedDate() As DateTime
        Get
            Try
                If proParent.Columns.Contains("ActivatedDate") = False Then
                    Return New DateTime(1990, 1, 1)
                End If
                If proParent.Rows(proRowIndex).IsNull("ActivatedDate") Then
                    Return New DateTime(1990, 1, 1)
                End If
                Return proParent.Rows(proRowIndex)("ActivatedDate")
            Catch ex As Exception
                Exception = ex
                Return New DateTime(1990, 1, 1)
            End Try
        End Get
        Set(ByVal value As DateTime)
            Try
                proParent.Rows(proRowIndex)("ActivatedDate") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    Public Property ModifiedDate() As DateTime
        Get
            Try
                If proParent.Columns.Contains("ModifiedDate") = False Then
                    Return New DateTime(1990, 1, 1)
                End If
                If proParent.Rows(proRowIndex).IsNull("ModifiedDate") Then
                    Return New DateTime(1990, 1, 1)
                End If
                Return proParent.Rows(proRowIndex)("ModifiedDate")
            Catch ex As Exception
                Exception = ex
                Return New DateTime(1990, 1, 1)
            End Try
        End Get
        Set(ByVal value As DateTime)
            Try
                proParent.Rows(proRowIndex)("ModifiedDate") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Uses -1 for a missing, null or unreadable cell, as the other Integer properties do.
    ''' </summary>
    Public Property ModifiedBy() As Integer
        Get
            Try
                If proParent.Columns.Contains("ModifiedBy") = False Then
                    Return -1
                End If
                If proParent.Rows(proRowIndex).IsNull("ModifiedBy") Then
                    Return -1
                End If
                Return proParent.Rows(proRowIndex)("ModifiedBy")
            Catch ex As Exception
                Exception = ex
                Return -1
            End Try
        End Get
        Set(ByVal value As Integer)
            Try
                proParent.Rows(proRowIndex)("ModifiedBy") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    Public Property SQLVersion() As String
        Get
            Try
                If proParent.Columns.Contains("SQLVersion") = False Then
                    Return ""
                End If
                If proParent.Rows(proRowIndex).IsNull("SQLVersion") Then
                    Return ""
                End If
                Return proParent.Rows(proRowIndex)("SQLVersion")
            Catch ex As Exception
                Exception = ex
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                proParent.Rows(proRowIndex)("SQLVersion") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    Public Property OSVersion() As String
        Get
            Try
                If proParent.Columns.Contains("OSVersion") = False Then
                    Return ""
                End If
                If proParent.Rows(proRowIndex).IsNull("OSVersion") Then
                    Return ""
                End If
                Return proParent.Rows(proRowIndex)("OSVersion")
            Catch ex As Exception
                Exception = ex
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                proParent.Rows(proRowIndex)("OSVersion") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    Public Property WebVersion() As String
        Get
            Try
                If proParent.Columns.Contains("WebVersion") = False Then
                    Return ""
                End If
                If proParent.Rows(proRowIndex).IsNull("WebVersion") Then
                    Return ""
                End If
                Return proParent.Rows(proRowIndex)("WebVersion")
            Catch ex As Exception
                Exception = ex
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                proParent.Rows(proRowIndex)("WebVersion") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    Public Property AgentVersion() As String
        Get
            Try
                If proParent.Columns.Contains("AgentVersion") = False Then
                    Return ""
                End If
                If proParent.Rows(proRowIndex).IsNull("AgentVersion") Then
                    Return ""
                End If
                Return proParent.Rows(proRowIndex)("AgentVersion")
            Catch ex As Exception
                Exception = ex
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                proParent.Rows(proRowIndex)("AgentVersion") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    ''' <summary>
    ''' False is returned for a missing column, a null cell or an error. So a False here does not
    ''' prove the column holds False.
    ''' </summary>
    Public Property SysUserUpdated() As Boolean
        Get
            Try
                If proParent.Columns.Contains("SysUserUpdated") = False Then
                    Return False
                End If
                If proParent.Rows(proRowIndex).IsNull("SysUserUpdated") Then
                    Return False
                End If
                Return proParent.Rows(proRowIndex)("SysUserUpdated")
            Catch ex As Exception
                Exception = ex
                Return False
            End Try
        End Get
        Set(ByVal value As Boolean)
            Try
                proParent.Rows(proRowIndex)("SysUserUpdated") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    Public Property eFWorkstationVersion() As String
        Get
            Try
                If proParent.Columns.Contains("eFWorkstationVersion") = False Then
                    Return ""
                End If
                If proParent.Rows(proRowIndex).IsNull("eFWorkstationVersion") Then
                    Return ""
                End If
                Return proParent.Rows(proRowIndex)("eFWorkstationVersion")
            Catch ex As Exception
                Exception = ex
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                proParent.Rows(proRowIndex)("eFWorkstationVersion") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Falls back to the same 1 January 1990 default as the other date properties.
    ''' </summary>
    Public Property AgentAlive() As DateTime
        Get
            Try
                If proParent.Columns.Contains("AgentAlive") = False Then
                    Return New DateTime(1990, 1, 1)
                End If
                If proParent.Rows(proRowIndex).IsNull("AgentAlive") Then
                    Return New DateTime(1990, 1, 1)
                End If
                Return proParent.Rows(proRowIndex)("AgentAlive")
            Catch ex As Exception
                Exception = ex
                Return New DateTime(1990, 1, 1)
            End Try
        End Get
        Set(ByVal value As DateTime)
            Try
                proParent.Rows(proRowIndex)("AgentAlive") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    Public Property eFAACTVersion() As String
        Get
            Try
                If proParent.Columns.Contains("eFAACTVersion") = False Then
                    Return ""
                End If
                If proParent.Rows(proRowIndex).IsNull("eFAACTVersion") Then
                    Return ""
                End If
                Return proParent.Rows(proRowIndex)("eFAACTVersion")
            Catch ex As Exception
                Exception = ex
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                proParent.Rows(proRowIndex)("eFAACTVersion") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    Public Property eFAACTSystemVersion() As String
        Get
            Try
                If proParent.Columns.Contains("eFAACTSystemVersion") = False Then
                    Return ""
                End If
                If proParent.Rows(proRowIndex).IsNull("eFAACTSystemVersion") Then
                    Return ""
                End If
                Return proParent.Rows(proRowIndex)("eFAACTSystemVersion")
            Catch ex As Exception
                Exception = ex
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                proParent.Rows(proRowIndex)("eFAACTSystemVersion") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    Public Property SQLReportsLocation() As String
        Get
            Try
                If proParent.Columns.Contains("SQLReportsLocation") = False Then
                    Return ""
                End If
                If proParent.Rows(proRowIndex).IsNull("SQLReportsLocation") Then
                    Return ""
                End If
                Return proParent.Rows(proRowIndex)("SQLReportsLocation")
            Catch ex As Exception
                Exception = ex
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                proParent.Rows(proRowIndex)("SQLReportsLocation") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    ''' <summary>
    ''' The column name, the property name and the key used in Compress and Decompress all share
    ''' this spelling. All four must stay identical for a value to round-trip.
    ''' </summary>
    Public Property SQLReportsVerson() As String
        Get
            Try
                If proParent.Columns.Contains("SQLReportsVerson") = False Then
                    Return ""
                End If
                If proParent.Rows(proRowIndex).IsNull("SQLReportsVerson") Then
                    Return ""
                End If
                Return proParent.Rows(proRowIndex)("SQLReportsVerson")
            Catch ex As Exception
                Exception = ex
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                proParent.Rows(proRowIndex)("SQLReportsVerson") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Same 1 January 1990 default as the other date properties.
    ''' </summary>
    Public Property LastUsed_SSO() As DateTime
        Get
            Try
                If proParent.Columns.Contains("LastUsed_SSO") = False Then
                    Return New DateTime(1990, 1, 1)
                End If
                If proParent.Rows(proRowIndex).IsNull("LastUsed_SSO") Then
                    Return New DateTime(1990, 1, 1)
                End If
                Return proParent.Rows(proRowIndex)("LastUsed_SSO")
            Catch ex As Exception
                Exception = ex
                Return New DateTime(1990, 1, 1)
            End Try
        End Get
        Set(ByVal value As DateTime)
            Try
                proParent.Rows(proRowIndex)("LastUsed_SSO") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    Public Property eFAACTImageVersion() As String
        Get
            Try
                If proParent.Columns.Contains("eFAACTImageVersion") = False Then
                    Return ""
                End If
                If proParent.Rows(proRowIndex).IsNull("eFAACTImageVersion") Then
                    Return ""
                End If
                Return proParent.Rows(proRowIndex)("eFAACTImageVersion")
            Catch ex As Exception
                Exception = ex
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                proParent.Rows(proRowIndex)("eFAACTImageVersion") = value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Commits the bound row's pending edits in memory by calling AcceptChanges. Afterwards the row
    ''' reports Unchanged and its current values become its original values. It does not itself
    ''' write anything to a database.
    ''' </summary>
    Public Sub UpdateSource()
        ' Cleared first so that, after the call, Exception reflects only the outcome of this
        ' commit.
        Exception = Nothing
        Try
            proParent.Rows(proRowIndex).AcceptChanges()
        Catch ex As Exception
            Exception = ex
        End Try
    End Sub

    ''' <summary>
    ''' Builds one string from every property in a fixed order. Each entry is the name, then
    ''' Chr(191), then the value, then Chr(192). The values come from the getters, so missing or
    ''' null cells appear as their defaults (for example "-1" or ""). Decompress can read the result
    ''' back.
    ''' </summary>
    Public Function Compress() As String

        ' The exception text is captured before any getter runs. Failures raised by the getters
        ' during this call therefore replace Exception but do not appear in the returned string.
        Dim ExceptionStr As String = String.Empty
        If Exception IsNot Nothing Then
            ExceptionStr = Exception.ToString
        End If
        Dim proInfo As String = String.Empty

        ' For example, CustomerID 42 and InstanceName "Main" give "CustomerID" & Chr(191) & "42" &
        ' Chr(192) & "InstanceName" & Chr(191) & "Main" & Chr(192) at the start of the result. A
        ' value must not contain Chr(191) or Chr(192), because Decompress splits on those
        ' characters.
        proInfo &= "CustomerID" & Chr(191) & CustomerID.ToString & Chr(192)
        proInfo &= "InstanceName" & Chr(191) & InstanceName & Chr(192)
        proInfo &= "IPAddress" & Chr(191) & IPAddress & Chr(192)
        proInfo &= "InternalIPV4Addr" & Chr(191) & InternalIPV4Addr & Chr(192)
        proInfo &= "ExternalIPV4Addr" & Chr(191) & ExternalIPV4Addr & Chr(192)
        proInfo &= "PortNumber" & Chr(191) & PortNumber & Chr(192)
        ' DateTime.ToString uses the current culture's format. The same text is converted back to
        ' a DateTime when Decompress assigns it, so both ends rely on parsing in that culture.
        proInfo &= "ActivatedDate" & Chr(191) & ActivatedDate.ToString & Chr(192)
        proInfo &= "ModifiedDate" & Chr(191) & ModifiedDate.ToString & Chr(192)
        proInfo &= "ModifiedBy" & Chr(191) & ModifiedBy.ToString & Chr(192)
        proInfo &= "SQLVersion" & Chr(191) & SQLVersion & Chr(192)
        proInfo &= "OSVersion" & Chr(191) & OSVersion & Chr(192)
        proInfo &= "WebVersion" & Chr(191) & WebVersion & Chr(192)
        proInfo &= "AgentVersion" & Chr(191) & AgentVersion & Chr(192)
        ' Boolean.ToString gives "True" or "False", which the Boolean conversion in Decompress
        ' accepts.
        proInfo &= "SysUserUpdated" & Chr(191) & SysUserUpdated.ToString & Chr(192)
        proInfo &= "eFWorkstationVersion" & Chr(191) & eFWorkstationVersion & Chr(192)
        proInfo &= "AgentAlive" & Chr(191) & AgentAlive.ToString & Chr(192)
        proInfo &= "eFAACTVersion" & Chr(191) & eFAACTVersion & Chr(192)
        proInfo &= "eFAACTSystemVersion" & Chr(191) & eFAACTSystemVersion & Chr(192)
        proInfo &= "SQLReportsLocation" & Chr(191) & SQLReportsLocation & Chr(192)
        proInfo &= "SQLReportsVerson" & Chr(191) & SQLReportsVerson & Chr(192)
        proInfo &= "LastUsed_SSO" & Chr(191) & LastUsed_SSO.ToString & Chr(192)
        proInfo &= "eFAACTImageVersion" & Chr(191) & eFAACTImageVersion & Chr(192)
        proInfo &= "SQLUserName" & Chr(191) & SQLUserName & Chr(192)
        ' The value is written exactly as the getter returns it, with no change.
        proInfo &= "SQLPassword" & Chr(191) & SQLPassword & Chr(192)
        proInfo &= "ServerID" & Chr(191) & ServerID.ToString & Chr(192)
        proInfo &= "SQLInstanceID" & Chr(191) & SQLInstanceID & Chr(192)
        ' The last entry has no trailing Chr(192), so splitting the result yields no empty final
        ' segment. The exception text is the full ToString output, including any stack trace
        ' lines.
        proInfo &= "Exception" & Chr(191) & ExceptionStr
        Return proInfo
    End Function
    ''' <summary>
    ''' Reverses Compress. It splits on Chr(192) into entries and each entry on Chr(191) into a name
    ''' and a value, then assigns the value through the matching property setter. Values therefore
    ''' land in the bound DataRow and mark it modified. Names are matched case-sensitively, and
    ''' entries with an unknown name are skipped because the Select Case has no Case Else.
    ''' </summary>
    Public Sub Decompress(ByVal Value As String)
        ' An empty string leaves every property and Exception unchanged.
        If Value.Length > 0 Then
            Dim props() As String = Value.Split(Chr(192))
            For i As Integer = 0 To props.Length - 1
                ' Only the first two pieces are used. A value containing Chr(191) would be cut at
                ' that character.
                Dim prop() As String = props(i).Split(Chr(191))
                Select Case prop(0)
                    Case "CustomerID"
                        ' The text is converted to Integer at the assignment, before the setter's
                        ' Try is entered. For example, "42" becomes 42.
                        Me.CustomerID = prop(1)
                    Case "InstanceName"
                        Me.InstanceName = prop(1)
                    Case "IPAddress"
                        Me.IPAddress = prop(1)
                    Case "InternalIPV4Addr"
                        Me.InternalIPV4Addr = prop(1)
                    Case "ExternalIPV4Addr"
                        Me.ExternalIPV4Addr = prop(1)
                    Case "PortNumber"
                        Me.PortNumber = prop(1)
                    Case "ActivatedDate"
                        ' The text produced by DateTime.ToString is converted back to a DateTime
                        ' here.
                        Me.ActivatedDate = prop(1)
                    Case "ModifiedDate"
                        Me.ModifiedDate = prop(1)
                    Case "ModifiedBy"
                        Me.ModifiedBy = prop(1)
                    Case "SQLVersion"
                        Me.SQLVersion = prop(1)
                    Case "OSVersion"
                        Me.OSVersion = prop(1)
                    Case "WebVersion"
                        Me.WebVersion = prop(1)
                    Case "AgentVersion"
                        Me.AgentVersion = prop(1)
                    Case "SysUserUpdated"
                        ' The text "True" or "False" from Compress converts back to the matching
                        ' Boolean.
                        Me.SysUserUpdated = prop(1)
                    Case "eFWorkstationVersion"
                        Me.eFWorkstationVersion = prop(1)
                    Case "AgentAlive"
                        Me.AgentAlive = prop(1)
                    Case "eFAACTVersion"
                        Me.eFAACTVersion = prop(1)
                    Case "eFAACTSystemVersion"
                        Me.eFAACTSystemVersion = prop(1)
                    Case "SQLReportsLocation"
                        Me.SQLReportsLocation = prop(1)
                    Case "SQLReportsVerson"
                        Me.SQLReportsVerson = prop(1)
                    Case "LastUsed_SSO"
                        Me.LastUsed_SSO = prop(1)
                    Case "eFAACTImageVersion"
                        Me.eFAACTImageVersion = prop(1)
                    Case "SQLUserName"
                        Me.SQLUserName = prop(1)
                    Case "SQLPassword"
                        Me.SQLPassword = prop(1)
                    Case "ServerID"
                        ' "-1", which Compress writes when ServerID had no value, is stored into
                        ' the row as a real -1.
                        Me.ServerID = prop(1)
                    Case "SQLInstanceID"
                        Me.SQLInstanceID = prop(1)
                    ' A rebuilt exception only carries the text of the original as its message,
                    ' not its type or stack. An empty value leaves the current Exception untouched
                    ' rather than clearing it.
                    Case "Exception"
                        If prop(1).Length > 0 Then
                            Exception = New Exception(prop(1))
                        End If
                End Select
            Next
        End If
    End Sub
End Class
