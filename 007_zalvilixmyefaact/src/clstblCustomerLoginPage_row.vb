''' <summary>
''' Holds one customer's login-page appearance settings, loads them from the support database,
''' writes them back through stored procedures, and renders them as a CSS stylesheet string. The
''' ByVal CustomerId constructor runs the GET procedure and copies each non-NULL column into a
''' private pro field. Insert and Update read those same fields and send them as parameters, where
''' an empty string or a font size of -1 becomes NULL; Delete sends only the CustomerId. StyleSheet
''' builds body, form, control and heading rules from the fields without touching the database. No
''' database method throws to its caller: each one clears the public Exception field, catches any
''' failure into it, and always tries to close its connection, so callers must check Exception after
''' every call.
''' </summary>
Public Class clstblCustomerLoginPage_row
    ''' <summary>
    ''' Carries the error from the most recent constructor, Insert, Update or Delete call, or
    ''' Nothing if that call succeeded. Each of these members resets it before it starts, so it only
    ''' ever describes the latest call. Callers must read it before making another call, or the
    ''' earlier result is lost.
    ''' </summary>
    Public Exception As Exception = Nothing

    ''' <summary>
    ''' Leaves every field at its declared default: CustomerId and the font sizes at -1, strings
    ''' empty, and flags False. Set the properties on such an object and then call Insert to create
    ''' a new row.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Loads the row for CustomerId. When no row comes back, every field keeps its default and
    ''' Exception stays Nothing. A caller can tell this case apart from a loaded row because
    ''' CustomerId is still -1 afterward, unless the stored row itself has a NULL CustomerId.
    ''' </summary>
    Public Sub New(ByVal CustomerId As Integer)

        ' Reset first so that a successful load never leaves behind an error from an earlier call
        ' on this object.
        Exception = Nothing

        ' Both handles start as Nothing so that the Finally block can run even when the failure
        ' happens before either one is assigned.
        Dim SQLCn As SqlClient.SqlConnection = Nothing
        Dim SQLRd As SqlClient.SqlDataReader = Nothing

        Try

            ' Every database call in this class uses this same named connection. If the helper
            ' returns Nothing, the State check on the next line raises a NullReferenceException,
            ' which the Catch below records like any other error.
            SQLCn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)

            ' A connection that is returned but not open becomes an explicit exception here.
            ' Without this check the error would only surface later, at CreateCommand or
            ' ExecuteReader, with a less clear message.
            If SQLCn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim SQLCm As SqlClient.SqlCommand = SQLCn.CreateCommand

            Dim SQLPr As SqlClient.SqlParameter = Nothing

            ' The key is sent as a typed Int parameter and is not concatenated into the command
            ' text. That matches how Insert, Update and Delete send it too.
            SQLPr = New SqlClient.SqlParameter
            SQLPr.ParameterName = "CustomerId"
            SQLPr.SqlDbType = SqlDbType.Int
            SQLPr.SqlValue = CustomerId
            SQLCm.Parameters.Add(SQLPr)

            ' Allows up to 120 seconds in place of the SqlCommand default of 30 seconds. Insert
            ' and Update use the same limit, but Delete does not set one.
            SQLCm.CommandTimeout = 120

            SQLCm.CommandText = "efs_GETtblCustomerLoginPage"
            SQLCm.CommandType = CommandType.StoredProcedure

            ' The command runs as a stored procedure with the single CustomerId parameter. The
            ' reader stays open until the Finally block closes it.
            SQLRd = SQLCm.ExecuteReader

            ' Only the first row is read. Any further rows the procedure returns are ignored.
            If SQLRd.HasRows Then

                SQLRd.Read()

                ' Each column is checked with IsDBNull so that a NULL keeps the field's default:
                ' -1 for sizes, empty for strings, False for flags. Insert and Update treat those
                ' same defaults as "send NULL", so a load followed by a save keeps NULLs as NULLs.
                ' GetOrdinal throws if a column is missing from the result. In that case the
                ' fields assigned before it keep their new values, the rest keep their defaults,
                ' and the error goes into Exception.
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("CustomerId")) = False Then proCustomerId = SQLRd(SQLRd.GetOrdinal("CustomerId"))
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("LogoImage")) = False Then proLogoImage = SQLRd(SQLRd.GetOrdinal("LogoImage"))
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("BackgroundImage")) = False Then proBackgroundImage = SQLRd(SQLRd.GetOrdinal("BackgroundImage"))
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("BackgroundColor")) = False Then proBackgroundColor = SQLRd(SQLRd.GetOrdinal("BackgroundColor"))

                ' The title font columns feed the h1 rule in StyleSheet. A non-numeric size, or a
                ' non-boolean bold or italic value, raises a cast error that ends the load at that
                ' column.
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("Title_FontName")) = False Then proTitle_FontName = SQLRd(SQLRd.GetOrdinal("Title_FontName"))
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("Title_FontSize")) = False Then proTitle_FontSize = SQLRd(SQLRd.GetOrdinal("Title_FontSize"))
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("Title_FontColor")) = False Then proTitle_FontColor = SQLRd(SQLRd.GetOrdinal("Title_FontColor"))
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("Title_FontBold")) = False Then proTitle_FontBold = SQLRd(SQLRd.GetOrdinal("Title_FontBold"))
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("Title_FontItalics")) = False Then proTitle_FontItalics = SQLRd(SQLRd.GetOrdinal("Title_FontItalics"))

                ' The subtitle font columns feed the h2 rule in StyleSheet.
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("Subtitle_FontName")) = False Then proSubtitle_FontName = SQLRd(SQLRd.GetOrdinal("Subtitle_FontName"))
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("Subtitle_FontSize")) = False Then proSubtitle_FontSize = SQLRd(SQLRd.GetOrdinal("Subtitle_FontSize"))
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("Subtitle_FontColor")) = False Then proSubtitle_FontColor = SQLRd(SQLRd.GetOrdinal("Subtitle_FontColor"))
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("Subtitle_FontBold")) = False Then proSubtitle_FontBold = SQLRd(SQLRd.GetOrdinal("Subtitle_FontBold"))
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("Subtitle_FontItalics")) = False Then proSubtitle_FontItalics = SQLRd(SQLRd.GetOrdinal("Subtitle_FontItalics"))

                ' The footer font columns feed the h3 rule in StyleSheet.
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("Footer_FontName")) = False Then proFooter_FontName = SQLRd(SQLRd.GetOrdinal("Footer_FontName"))
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("Footer_FontSize")) = False Then proFooter_FontSize = SQLRd(SQLRd.GetOrdinal("Footer_FontSize"))
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("Footer_FontColor")) = False Then proFooter_FontColor = SQLRd(SQLRd.GetOrdinal("Footer_FontColor"))
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("Footer_FontBold")) = False Then proFooter_FontBold = SQLRd(SQLRd.GetOrdinal("Footer_FontBold"))
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("Footer_FontItalics")) = False Then proFooter_FontItalics = SQLRd(SQLRd.GetOrdinal("Footer_FontItalics"))

                ' The body font columns feed the body, form and control rules in StyleSheet.
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("Body_FontName")) = False Then proBody_FontName = SQLRd(SQLRd.GetOrdinal("Body_FontName"))
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("Body_FontSize")) = False Then proBody_FontSize = SQLRd(SQLRd.GetOrdinal("Body_FontSize"))
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("Body_FontColor")) = False Then proBody_FontColor = SQLRd(SQLRd.GetOrdinal("Body_FontColor"))
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("Body_FontBold")) = False Then proBody_FontBold = SQLRd(SQLRd.GetOrdinal("Body_FontBold"))
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("Body_FontItalics")) = False Then proBody_FontItalics = SQLRd(SQLRd.GetOrdinal("Body_FontItalics"))

                ' These text and address columns are only stored in fields. StyleSheet does not
                ' use any of them.
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("Title")) = False Then proTitle = SQLRd(SQLRd.GetOrdinal("Title"))
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("Subtitle")) = False Then proSubtitle = SQLRd(SQLRd.GetOrdinal("Subtitle"))
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("Footer")) = False Then proFooter = SQLRd(SQLRd.GetOrdinal("Footer"))
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("OriginatingDomainName")) = False Then proOriginatingDomainName = SQLRd(SQLRd.GetOrdinal("OriginatingDomainName"))
                If SQLRd.IsDBNull(SQLRd.GetOrdinal("HomeUrl")) = False Then proHomeUrl = SQLRd(SQLRd.GetOrdinal("HomeUrl"))

            End If

        Catch ex As Exception
            ' The error is stored rather than rethrown, so the constructor always returns an
            ' object. After a failure, that object may be partly filled.
            Exception = ex
        Finally
            ' SQLRd is still Nothing when the failure comes before ExecuteReader. The Close call
            ' then throws, and this empty Catch absorbs it so that the connection close below
            ' still runs.
            Try
                SQLRd.Close()
            Catch ex As Exception
            End Try
            ' The connection close is wrapped the same way, so a Nothing connection or a failed
            ' close never escapes the constructor.
            Try
                SQLCn.Close()
            Catch ex As Exception
            End Try
        End Try

    End Sub

    'CustomerId
    Dim proCustomerId As Int32 = -1
    ''' <summary>
    ''' -1 is the default meaning "not set or not loaded". Insert, Update and Delete send this value
    ''' exactly as it is, including -1, with no NULL mapping.
    ''' </summary>
    Public Property CustomerId() As Int32
        Get
            CustomerId = proCustomerId
        End Get
        Set(ByVal value As Int32)
            proCustomerId = value
        End Set
    End Property

    'LogoImage
    Dim proLogoImage As String = String.Empty
    ''' <summary>
    ''' An empty value is sent as NULL by Insert and Update. The same rule applies to
    ''' BackgroundImage, BackgroundColor, the font names and colors, Title, Subtitle, Footer and
    ''' HomeUrl.
    ''' </summary>
    Public Property LogoImage() As String
        Get
            LogoImage = proLogoImage
        End Get
        Set(ByVal value As String)
            proLogoImage = value
        End Set
    End Property

    'BackgroundImage
    Dim proBackgroundImage As String = String.Empty
    ''' <summary>
    ''' Stored and sent to the database only. StyleSheet never reads it.
    ''' </summary>
    Public Property BackgroundImage() As String
        Get
            BackgroundImage = proBackgroundImage
        End Get
        Set(ByVal value As String)
            proBackgroundImage = value
        End Set
    End Property

    'BackgroundColor
    Dim proBackgroundColor As String = String.Empty
    ''' <summary>
    ''' When set, this adds a background-color line to the body and form rules. It also makes those
    ''' rules appear even when Body_FontName is empty.
    ''' </summary>
    Public Property BackgroundColor() As String
        Get
            BackgroundColor = proBackgroundColor
        End Get
        Set(ByVal value As String)
            proBackgroundColor = value
        End Set
    End Property

    'Title_FontName
    Dim proTitle_FontName As String = String.Empty
    ''' <summary>
    ''' Gates the whole h1 rule in StyleSheet. If it is empty, the other Title font settings produce
    ''' no CSS at all.
    ''' </summary>
    Public Property Title_FontName() As String
        Get
            Title_FontName = proTitle_FontName
        End Get
        Set(ByVal value As String)
            proTitle_FontName = value
        End Set
    End Property

    'Title_FontSize
    Dim proTitle_FontSize As Int32 = -1
    ''' <summary>
    ''' -1 means "no size": it is sent as NULL and produces no font-size line. Any other value,
    ''' including 0, is sent as it is and rendered with a pt suffix, for example 14 becomes
    ''' "font-size: 14pt;".
    ''' </summary>
    Public Property Title_FontSize() As Int32
        Get
            Title_FontSize = proTitle_FontSize
        End Get
        Set(ByVal value As Int32)
            proTitle_FontSize = value
        End Set
    End Property

    'Title_FontColor
    Dim proTitle_FontColor As String = String.Empty
    Public Property Title_FontColor() As String
        Get
            Title_FontColor = proTitle_FontColor
        End Get
        Set(ByVal value As String)
            proTitle_FontColor = value
        End Set
    End Property

    'Title_FontBold
    Dim proTitle_FontBold As Boolean = False
    ''' <summary>
    ''' The bold and italic flags have no NULL state. Insert and Update always send them as bits,
    ''' and False simply leaves out the CSS line.
    ''' </summary>
    Public Property Title_FontBold() As Boolean
        Get
            Title_FontBold = proTitle_FontBold
        End Get
        Set(ByVal value As Boolean)
            proTitle_FontBold = value
        End Set
    End Property

    'Title_FontItalics
    Dim proTitle_FontItalics As Boolean = False
    Public Property Title_FontItalics() As Boolean
        Get
            Title_FontItalics = proTitle_FontItalics
        End Get
        Set(ByVal value As Boolean)
            proTitle_FontItalics = value
        End Set
    End Property

    'Subtitle_FontName
    Dim proSubtitle_FontName As String = String.Empty
    ''' <summary>
    ''' Gates the h2 rule the same way Title_FontName gates h1.
    ''' </summary>
    Public Property Subtitle_FontName() As String
        Get
            Subtitle_FontName = proSubtitle_FontName
        End Get
        Set(ByVal value As String)
            proSubtitle_FontName = value
        End Set
    End Property

    'Subtitle_FontSize
    Dim proSubtitle_FontSize As Int32 = -1
    Public Property Subtitle_FontSize() As Int32
        Get
            Subtitle_FontSize = proSubtitle_FontSize
        End Get
        Set(ByVal value As Int32)
            proSubtitle_FontSize = value
        End Set
    End Property

    'Subtitle_FontColor
    Dim proSubtitle_FontColor As String = String.Empty
    Public Property Subtitle_FontColor() As String
        Get
            Subtitle_FontColor = proSubtitle_FontColor
        End Get
        Set(ByVal value As String)
            proSubtitle_FontColor = value
        End Set
    End Property

    'Subtitle_FontBold
    Dim proSubtitle_FontBold As Boolean = False
    Public Property Subtitle_FontBold() As Boolean
        Get
            Subtitle_FontBold = proSubtitle_FontBold
        End Get
        Set(ByVal value As Boolean)
            proSubtitle_FontBold = value
        End Set
    End Property

    'Subtitle_FontItalics
    Dim proSubtitle_FontItalics As Boolean = False
    Public Property Subtitle_FontItalics() As Boolean
        Get
            Subtitle_FontItalics = proSubtitle_FontItalics
        End Get
        Set(ByVal value As Boolean)
            proSubtitle_FontItalics = value
        End Set
    End Property

    'Footer_FontName
    Dim proFooter_FontName As String = String.Empty
    ''' <summary>
    ''' Gates the h3 rule the same way Title_FontName gates h1.
    ''' </summary>
    Public Property Footer_FontName() As String
        Get
            Footer_FontName = proFooter_FontName
        End Get
        Set(ByVal value As String)
            proFooter_FontName = value
        End Set
    End Property

    'Footer_FontSize
    Dim proFooter_FontSize As Int32 = -1
    Public Property Footer_FontSize() As Int32
        Get
            Footer_FontSize = proFooter_FontSize
        End Get
        Set(ByVal value As Int32)
            proFooter_FontSize = value
        End Set
    End Property

    'Footer_FontColor
    Dim proFooter_FontColor As String = String.Empty
    Public Property Footer_FontColor() As String
        Get
            Footer_FontColor = proFooter_FontColor
        End Get
        Set(ByVal value As String)
            proFooter_FontColor = value
        End Set
    End Property

    'Footer_FontBold
    Dim proFooter_FontBold As Boolean = False
    Public Property Footer_FontBold() As Boolean
        Get
            Footer_FontBold = proFooter_FontBold
        End Get
        Set(ByVal value As Boolean)
            proFooter_FontBold = value
        End Set
    End Property

    'Footer_FontItalics
    Dim proFooter_FontItalics As Boolean = False
    Public Property Footer_FontItalics() As Boolean
        Get
            Footer_FontItalics = proFooter_FontItalics
        End Get
        Set(ByVal value As Boolean)
            proFooter_FontItalics = value
        End Set
    End Property

    'Body_FontName
    Dim proBody_FontName As String = String.Empty
    ''' <summary>
    ''' Together with BackgroundColor, this decides whether StyleSheet emits anything for body, form
    ''' and the input controls.
    ''' </summary>
    Public Property Body_FontName() As String
        Get
            Body_FontName = proBody_FontName
        End Get
        Set(ByVal value As String)
            proBody_FontName = value
        End Set
    End Property

    'Body_FontSize
    Dim proBody_FontSize As Int32 = -1
    ''' <summary>
    ''' Appears in the body and form rules, and is also copied into the textarea, input, button and
    ''' select rules. It only takes effect when Body_FontName or BackgroundColor is non-empty.
    ''' </summary>
    Public Property Body_FontSize() As Int32
        Get
            Body_FontSize = proBody_FontSize
        End Get
        Set(ByVal value As Int32)
            proBody_FontSize = value
        End Set
    End Property

    'Body_FontColor
    Dim proBody_FontColor As String = String.Empty
    ''' <summary>
    ''' Appears in the body and form rules only. It is not copied to the control rules.
    ''' </summary>
    Public Property Body_FontColor() As String
        Get
            Body_FontColor = proBody_FontColor
        End Get
        Set(ByVal value As String)
            proBody_FontColor = value
        End Set
    End Property

    'Body_FontBold
    Dim proBody_FontBold As Boolean = False
    Public Property Body_FontBold() As Boolean
        Get
            Body_FontBold = proBody_FontBold
        End Get
        Set(ByVal value As Boolean)
            proBody_FontBold = value
        End Set
    End Property

    'Body_FontItalics
    Dim proBody_FontItalics As Boolean = False
    Public Property Body_FontItalics() As Boolean
        Get
            Body_FontItalics = proBody_FontItalics
        End Get
        Set(ByVal value As Boolean)
            proBody_FontItalics = value
        End Set
    End Property

    'Title
    Dim proTitle As String = String.Empty
    Public Property Title() As String
        Get
            Title = proTitle
        End Get
        Set(ByVal value As String)
            proTitle = value
        End Set
    End Property

    'Subtitle
    Dim proSubtitle As String = String.Empty
    Public Property Subtitle() As String
        Get
            Subtitle = proSubtitle
        End Get
        Set(ByVal value As String)
            proSubtitle = value
        End Set
    End Property

    'Footer
    Dim proFooter As String = String.Empty
    Public Property Footer() As String
        Get
            Footer = proFooter
        End Get
        Set(ByVal value As String)
            proFooter = value
        End Set
    End Property

    'OriginatingDomainName
    Dim proOriginatingDomainName As String = String.Empty
    ''' <summary>
    ''' Unlike the other strings, Insert and Update send this one as it is, so an empty value
    ''' reaches the database as an empty string and not as NULL.
    ''' </summary>
    Public Property OriginatingDomainName() As String
        Get
            OriginatingDomainName = proOriginatingDomainName
        End Get
        Set(ByVal value As String)
            proOriginatingDomainName = value
        End Set
    End Property

    'HomeUrl
    Dim proHomeUrl As String = String.Empty
    Public Property HomeUrl() As String
        Get
            HomeUrl = proHomeUrl
        End Get
        Set(ByVal value As String)
            proHomeUrl = value
        End Set
    End Property

    ''' <summary>
    ''' Creates a row from the current field values through the INS procedure, using one parameter
    ''' per property. Any failure, including one raised by the procedure itself, ends up in
    ''' Exception and not as a thrown error.
    ''' </summary>
    Public Sub Insert()

        ' Reset so that a successful insert clears any error left by an earlier call.
        Exception = Nothing

        Dim SQLCn As SqlClient.SqlConnection = Nothing
        Dim SQLPr As SqlClient.SqlParameter = Nothing

        Try

            ' Uses the same connection source and open-state check as the constructor, with the
            ' same handling of a Nothing or closed connection.
            SQLCn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)

            If SQLCn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim SQLCm As SqlClient.SqlCommand = SQLCn.CreateCommand

            ' The key goes in exactly as held, so an object created with the parameterless
            ' constructor and never given a CustomerId inserts -1.
            SQLPr = New SqlClient.SqlParameter
            SQLPr.ParameterName = "CustomerId"
            SQLPr.SqlDbType = SqlDbType.Int
            SQLPr.SqlValue = proCustomerId
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "LogoImage"
                .SqlDbType = SqlDbType.NVarChar
                ' An empty string is sent as DBNull.Value, which mirrors the IsDBNull check in the
                ' constructor that turns a NULL back into an empty string.
                If proLogoImage.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proLogoImage
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "BackgroundImage"
                .SqlDbType = SqlDbType.NVarChar
                If proBackgroundImage.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proBackgroundImage
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "BackgroundColor"
                .SqlDbType = SqlDbType.NVarChar
                If proBackgroundColor.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proBackgroundColor
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Title_FontName"
                .SqlDbType = SqlDbType.NVarChar
                If proTitle_FontName.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proTitle_FontName
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Title_FontSize"
                .SqlDbType = SqlDbType.Int
                ' -1 is sent as NULL, and every other size is sent as given. For example, 0 stays
                ' 0, while -1 round-trips as NULL and reloads as -1.
                If proTitle_FontSize = -1 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proTitle_FontSize
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Title_FontColor"
                .SqlDbType = SqlDbType.NVarChar
                If proTitle_FontColor.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proTitle_FontColor
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            ' Bits are always sent as true or false, so a NULL stored in the database becomes
            ' False after a load and save.
            SQLPr.ParameterName = "Title_FontBold"
            SQLPr.SqlDbType = SqlDbType.Bit
            SQLPr.SqlValue = proTitle_FontBold
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            SQLPr.ParameterName = "Title_FontItalics"
            SQLPr.SqlDbType = SqlDbType.Bit
            SQLPr.SqlValue = proTitle_FontItalics
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Subtitle_FontName"
                .SqlDbType = SqlDbType.NVarChar
                If proSubtitle_FontName.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proSubtitle_FontName
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Subtitle_FontSize"
                .SqlDbType = SqlDbType.Int
                If proSubtitle_FontSize = -1 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proSubtitle_FontSize
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Subtitle_FontColor"
                .SqlDbType = SqlDbType.NVarChar
                If proSubtitle_FontColor.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proSubtitle_FontColor
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            SQLPr.ParameterName = "Subtitle_FontBold"
            SQLPr.SqlDbType = SqlDbType.Bit
            SQLPr.SqlValue = proSubtitle_FontBold
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            SQLPr.ParameterName = "Subtitle_FontItalics"
            SQLPr.SqlDbType = SqlDbType.Bit
            SQLPr.SqlValue = proSubtitle_FontItalics
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Footer_FontName"
                .SqlDbType = SqlDbType.NVarChar
                If proFooter_FontName.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proFooter_FontName
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Footer_FontSize"
                .SqlDbType = SqlDbType.Int
                If proFooter_FontSize = -1 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proFooter_FontSize
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Footer_FontColor"
                .SqlDbType = SqlDbType.NVarChar
                If proFooter_FontColor.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proFooter_FontColor
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            SQLPr.ParameterName = "Footer_FontBold"
            SQLPr.SqlDbType = SqlDbType.Bit
            SQLPr.SqlValue = proFooter_FontBold
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            SQLPr.ParameterName = "Footer_FontItalics"
            SQLPr.SqlDbType = SqlDbType.Bit
            SQLPr.SqlValue = proFooter_FontItalics
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Body_FontName"
                .SqlDbType = SqlDbType.NVarChar
                If proBody_FontName.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proBody_FontName
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Body_FontSize"
                .SqlDbType = SqlDbType.Int
                If proBody_FontSize = -1 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proBody_FontSize
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Body_FontColor"
                .SqlDbType = SqlDbType.NVarChar
                If proBody_FontColor.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proBody_FontColor
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            SQLPr.ParameterName = "Body_FontBold"
            SQLPr.SqlDbType = SqlDbType.Bit
            SQLPr.SqlValue = proBody_FontBold
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            SQLPr.ParameterName = "Body_FontItalics"
            SQLPr.SqlDbType = SqlDbType.Bit
            SQLPr.SqlValue = proBody_FontItalics
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Title"
                .SqlDbType = SqlDbType.NVarChar
                If proTitle.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proTitle
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Subtitle"
                .SqlDbType = SqlDbType.NVarChar
                If proSubtitle.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proSubtitle
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Footer"
                .SqlDbType = SqlDbType.NVarChar
                If proFooter.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proFooter
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            ' No empty check here. String.Empty is sent as an empty NVarChar value.
            SQLPr.ParameterName = "OriginatingDomainName"
            SQLPr.SqlDbType = SqlDbType.NVarChar
            SQLPr.SqlValue = proOriginatingDomainName
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "HomeUrl"
                .SqlDbType = SqlDbType.NVarChar
                If proHomeUrl.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proHomeUrl
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            ' Applies the same 120-second limit as the load.
            SQLCm.CommandTimeout = 120

            SQLCm.CommandText = "efs_INStblCustomerLoginPage"
            SQLCm.CommandType = CommandType.StoredProcedure

            ' The affected-row count is discarded. Success is judged only by the absence of an
            ' exception.
            SQLCm.ExecuteNonQuery()

        Catch ex As Exception
            ' Procedure errors, such as a duplicate key if the database rejects one, are stored
            ' here and never rethrown.
            Exception = ex
        Finally
            ' There is no reader in this method, so only the connection is closed, and any error
            ' during the close is swallowed.
            Try
                SQLCn.Close()
            Catch ex As Exception
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Sends the same parameters under the same NULL rules as Insert, but through the UPD
    ''' procedure. Any change to the parameter list in one method must be made in the other as well.
    ''' </summary>
    Public Sub Update()

        ' Reset so that this call's result does not mix with an earlier one.
        Exception = Nothing

        Dim SQLCn As SqlClient.SqlConnection = Nothing
        Dim SQLPr As SqlClient.SqlParameter = Nothing

        Try

            SQLCn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)

            If SQLCn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim SQLCm As SqlClient.SqlCommand = SQLCn.CreateCommand

            ' The key identifies which row to change. It is sent exactly as held, with -1 passed
            ' through.
            SQLPr = New SqlClient.SqlParameter
            SQLPr.ParameterName = "CustomerId"
            SQLPr.SqlDbType = SqlDbType.Int
            SQLPr.SqlValue = proCustomerId
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "LogoImage"
                .SqlDbType = SqlDbType.NVarChar
                If proLogoImage.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proLogoImage
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "BackgroundImage"
                .SqlDbType = SqlDbType.NVarChar
                If proBackgroundImage.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proBackgroundImage
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "BackgroundColor"
                .SqlDbType = SqlDbType.NVarChar
                If proBackgroundColor.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proBackgroundColor
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Title_FontName"
                .SqlDbType = SqlDbType.NVarChar
                If proTitle_FontName.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proTitle_FontName
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Title_FontSize"
                .SqlDbType = SqlDbType.Int
                If proTitle_FontSize = -1 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proTitle_FontSize
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Title_FontColor"
                .SqlDbType = SqlDbType.NVarChar
                If proTitle_FontColor.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proTitle_FontColor
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            SQLPr.ParameterName = "Title_FontBold"
            SQLPr.SqlDbType = SqlDbType.Bit
            SQLPr.SqlValue = proTitle_FontBold
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            SQLPr.ParameterName = "Title_FontItalics"
            SQLPr.SqlDbType = SqlDbType.Bit
            SQLPr.SqlValue = proTitle_FontItalics
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Subtitle_FontName"
                .SqlDbType = SqlDbType.NVarChar
                If proSubtitle_FontName.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proSubtitle_FontName
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Subtitle_FontSize"
                .SqlDbType = SqlDbType.Int
                If proSubtitle_FontSize = -1 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proSubtitle_FontSize
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Subtitle_FontColor"
                .SqlDbType = SqlDbType.NVarChar
                If proSubtitle_FontColor.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proSubtitle_FontColor
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            SQLPr.ParameterName = "Subtitle_FontBold"
            SQLPr.SqlDbType = SqlDbType.Bit
            SQLPr.SqlValue = proSubtitle_FontBold
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            SQLPr.ParameterName = "Subtitle_FontItalics"
            SQLPr.SqlDbType = SqlDbType.Bit
            SQLPr.SqlValue = proSubtitle_FontItalics
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Footer_FontName"
                .SqlDbType = SqlDbType.NVarChar
                If proFooter_FontName.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proFooter_FontName
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Footer_FontSize"
                .SqlDbType = SqlDbType.Int
                If proFooter_FontSize = -1 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proFooter_FontSize
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Footer_FontColor"
                .SqlDbType = SqlDbType.NVarChar
                If proFooter_FontColor.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proFooter_FontColor
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            SQLPr.ParameterName = "Footer_FontBold"
            SQLPr.SqlDbType = SqlDbType.Bit
            SQLPr.SqlValue = proFooter_FontBold
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            SQLPr.ParameterName = "Footer_FontItalics"
            SQLPr.SqlDbType = SqlDbType.Bit
            SQLPr.SqlValue = proFooter_FontItalics
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Body_FontName"
                .SqlDbType = SqlDbType.NVarChar
                If proBody_FontName.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proBody_FontName
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Body_FontSize"
                .SqlDbType = SqlDbType.Int
                If proBody_FontSize = -1 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proBody_FontSize
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Body_FontColor"
                .SqlDbType = SqlDbType.NVarChar
                If proBody_FontColor.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proBody_FontColor
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            SQLPr.ParameterName = "Body_FontBold"
            SQLPr.SqlDbType = SqlDbType.Bit
            SQLPr.SqlValue = proBody_FontBold
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            SQLPr.ParameterName = "Body_FontItalics"
            SQLPr.SqlDbType = SqlDbType.Bit
            SQLPr.SqlValue = proBody_FontItalics
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Title"
                .SqlDbType = SqlDbType.NVarChar
                If proTitle.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proTitle
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Subtitle"
                .SqlDbType = SqlDbType.NVarChar
                If proSubtitle.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proSubtitle
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "Footer"
                .SqlDbType = SqlDbType.NVarChar
                If proFooter.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proFooter
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            SQLPr.ParameterName = "OriginatingDomainName"
            SQLPr.SqlDbType = SqlDbType.NVarChar
            ' Like Insert, this sends an empty OriginatingDomainName as an empty string, not as
            ' NULL.
            SQLPr.SqlValue = proOriginatingDomainName
            SQLCm.Parameters.Add(SQLPr)

            SQLPr = New SqlClient.SqlParameter
            With SQLPr
                .ParameterName = "HomeUrl"
                .SqlDbType = SqlDbType.NVarChar
                If proHomeUrl.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proHomeUrl
                End If
            End With
            SQLCm.Parameters.Add(SQLPr)

            ' Uses the same 120-second limit as Insert and the load.
            SQLCm.CommandTimeout = 120

            SQLCm.CommandText = "efs_UPDtblCustomerLoginPage"
            SQLCm.CommandType = CommandType.StoredProcedure

            ' The row count is ignored, so an update that matches no row still leaves Exception as
            ' Nothing, unless the procedure raises an error of its own.
            SQLCm.ExecuteNonQuery()

        Catch ex As Exception
            Exception = ex
        Finally
            Try
                SQLCn.Close()
            Catch ex As Exception
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Removes the row for the current CustomerId through the DEL procedure. No other field is
    ''' sent.
    ''' </summary>
    Public Sub Delete()

        ' Reset so that a successful delete reports no error.
        Exception = Nothing

        Dim SQLCn As SqlClient.SqlConnection = Nothing
        Dim SQLPr As SqlClient.SqlParameter = Nothing

        Try

            SQLCn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)

            If SQLCn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim SQLCm As SqlClient.SqlCommand = SQLCn.CreateCommand

            ' Only the key is needed here, and it is sent exactly as held.
            SQLPr = New SqlClient.SqlParameter
            SQLPr.ParameterName = "CustomerId"
            SQLPr.SqlDbType = SqlDbType.Int
            SQLPr.SqlValue = proCustomerId
            SQLCm.Parameters.Add(SQLPr)

            ' CommandTimeout is not set in this method, so the SqlCommand default of 30 seconds
            ' applies, not the 120 seconds used elsewhere.
            SQLCm.CommandText = "efs_DELtblCustomerLoginPage"
            SQLCm.CommandType = CommandType.StoredProcedure
            ' As in Update, a delete that matches no row is not reported as an error.
            SQLCm.ExecuteNonQuery()

        Catch ex As Exception
            ' Errors are stored rather than thrown, matching the other database methods.
            Exception = ex
        Finally
            Try
                SQLCn.Close()
            Catch ex As Exception
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Builds CSS text from the current field values without querying the database, so it reflects
    ''' any property changes made since the load. Values are inserted into the CSS as they are, and
    ''' an object with all defaults returns an empty string.
    ''' </summary>
    Public ReadOnly Property StyleSheet() As String
        Get

            Dim stylesBody As String = String.Empty
            Dim stylesTextArea As String = String.Empty
            Dim stylesInput As String = String.Empty
            Dim stylesButton As String = String.Empty
            Dim stylesDropdown As String = String.Empty

            ' The body block appears only when a body font name or a background color is set. For
            ' example, a body size of 12 with both of those empty produces no body, form or
            ' control rules at all.
            If proBody_FontName.Length > 0 Or proBackgroundColor.Length > 0 Then
                stylesBody = stylesBody & "body" & vbCrLf
                stylesBody = stylesBody & "{" & vbCrLf
                If proBody_FontName.Length > 0 Then
                    stylesBody = stylesBody & vbTab & "font-family: " & proBody_FontName & ";" & vbCrLf
                End If
                If proBody_FontSize > -1 Then
                    stylesBody = stylesBody & vbTab & "font-size: " & proBody_FontSize & "pt;" & vbCrLf
                End If
                ' This snapshot is taken after the font-family and font-size lines but before
                ' color, bold, italic and background. It also has no closing brace, which makes it
                ' a template for the control rules below. For example, with Body_FontName Arial
                ' and Body_FontSize 10 it holds "body{font-family: Arial;font-size: 10pt;", line
                ' breaks aside.
                Dim fontstylesBody As String = stylesBody
                If proBody_FontColor.Length > 0 Then
                    stylesBody = stylesBody & vbTab & "color: " & proBody_FontColor & ";" & vbCrLf
                End If
                If proBody_FontBold Then
                    stylesBody = stylesBody & vbTab & "font-weight: bold;" & vbCrLf
                End If
                If proBody_FontItalics Then
                    stylesBody = stylesBody & vbTab & "font-style: italic;" & vbCrLf
                End If
                If proBackgroundColor.Length > 0 Then
                    stylesBody = stylesBody & vbTab & "background-color: " & proBackgroundColor & ";" & vbCrLf
                End If
                ' Closes the body rule, which now holds every body setting that is present, plus
                ' the background color.
                stylesBody = stylesBody & "}" & vbCrLf
                ' The form rule is a copy of the finished body rule with "body" replaced by
                ' "form", so forms get the same font, color, weight, style and background.
                Dim stylesForm As String = stylesBody
                stylesForm = stylesForm.Replace("body", "form")
                stylesBody = stylesBody & stylesForm

                ' Controls get rules only when the snapshot holds a font family or a font size.
                ' When only BackgroundColor and a body size are set, this test still passes
                ' through the font-size line.
                If fontstylesBody.Contains("font-family:") Or fontstylesBody.Contains("font-size") Then
                    stylesTextArea = fontstylesBody
                    stylesTextArea = stylesTextArea.Replace("body", "textarea")
                    ' Adds the closing brace that the snapshot lacked. The textarea, input, button
                    ' and select rules therefore carry only font-family and font-size, never the
                    ' color, weight, style or background.
                    stylesTextArea = stylesTextArea & "}" & vbCrLf

                    stylesInput = fontstylesBody
                    stylesInput = stylesInput.Replace("body", "input")
                    stylesInput = stylesInput & "}" & vbCrLf

                    stylesButton = fontstylesBody
                    stylesButton = stylesButton.Replace("body", "button")
                    stylesButton = stylesButton & "}" & vbCrLf

                    stylesDropdown = fontstylesBody
                    stylesDropdown = stylesDropdown.Replace("body", "select")
                    stylesDropdown = stylesDropdown & "}" & vbCrLf
                End If

                ' The output order is body, form, textarea, input, button, select. The control
                ' strings stay empty when the check above fails, so they add nothing in that case.
                stylesBody = stylesBody _
                    & stylesTextArea _
                    & stylesInput _
                    & stylesButton _
                    & stylesDropdown

            End If

            ' The title settings become an h1 rule, but only when a title font name is set. For
            ' example, Title_FontSize 24 with an empty name emits nothing.
            If proTitle_FontName.Length > 0 Then

                stylesBody = stylesBody & "h1" & vbCrLf
                stylesBody = stylesBody & "{" & vbCrLf
                If proTitle_FontName.Length > 0 Then
                    stylesBody = stylesBody & vbTab & "font-family: " & proTitle_FontName & ";" & vbCrLf
                End If
                ' The size is written in points, as in the body rule, for example 24 becomes
                ' "font-size: 24pt;".
                If proTitle_FontSize > -1 Then
                    stylesBody = stylesBody & vbTab & "font-size: " & proTitle_FontSize & "pt;" & vbCrLf
                End If
                If proTitle_FontColor.Length > 0 Then
                    stylesBody = stylesBody & vbTab & "color: " & proTitle_FontColor & ";" & vbCrLf
                End If
                If proTitle_FontBold Then
                    stylesBody = stylesBody & vbTab & "font-weight: bold;" & vbCrLf
                End If
                If proTitle_FontItalics Then
                    stylesBody = stylesBody & vbTab & "font-style: italic;" & vbCrLf
                End If
                ' Each heading rule is closed on its own, and the h1, h2 and h3 rules are appended
                ' after all the body and control rules.
                stylesBody = stylesBody & "}" & vbCrLf

            End If
            ' The subtitle settings become an h2 rule, gated by Subtitle_FontName in the same way
            ' as h1.
            If proSubtitle_FontName.Length > 0 Then

                stylesBody = stylesBody & "h2" & vbCrLf
                stylesBody = stylesBody & "{" & vbCrLf
                If proSubtitle_FontName.Length > 0 Then
                    stylesBody = stylesBody & vbTab & "font-family: " & proSubtitle_FontName & ";" & vbCrLf
                End If
                If proSubtitle_FontSize > -1 Then
                    stylesBody = stylesBody & vbTab & "font-size: " & proSubtitle_FontSize & "pt;" & vbCrLf
                End If
                If proSubtitle_FontColor.Length > 0 Then
                    stylesBody = stylesBody & vbTab & "color: " & proSubtitle_FontColor & ";" & vbCrLf
                End If
                If proSubtitle_FontBold Then
                    stylesBody = stylesBody & vbTab & "font-weight: bold;" & vbCrLf
                End If
                If proSubtitle_FontItalics Then
                    stylesBody = stylesBody & vbTab & "font-style: italic;" & vbCrLf
                End If
                stylesBody = stylesBody & "}" & vbCrLf

            End If
            ' The footer settings become an h3 rule, gated by Footer_FontName in the same way. The
            ' Footer text itself is not used here.
            If proFooter_FontName.Length > 0 Then

                stylesBody = stylesBody & "h3" & vbCrLf
                stylesBody = stylesBody & "{" & vbCrLf
                If proFooter_FontName.Length > 0 Then
                    stylesBody = stylesBody & vbTab & "font-family: " & proFooter_FontName & ";" & vbCrLf
                End If
                If proFooter_FontSize > -1 Then
                    stylesBody = stylesBody & vbTab & "font-size: " & proFooter_FontSize & "pt;" & vbCrLf
                End If
                If proFooter_FontColor.Length > 0 Then
                    stylesBody = stylesBody & vbTab & "color: " & proFooter_FontColor & ";" & vbCrLf
                End If
                If proFooter_FontBold Then
                    stylesBody = stylesBody & vbTab & "font-weight: bold;" & vbCrLf
                End If
                If proFooter_FontItalics Then
                    stylesBody = stylesBody & vbTab & "font-style: italic;" & vbCrLf
                End If
                stylesBody = stylesBody & "}" & vbCrLf

            End If

            ' Returns the combined text, each line ending in a carriage return and line feed. The
            ' result is empty when no gating field is set.
            Return stylesBody

        End Get
    End Property

End Class
