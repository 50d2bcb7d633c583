Option Explicit On

Imports System.Data.SqlClient
Imports SqlParameter = System.Data.SqlClient.SqlParameter
Imports zalvilix.sql

''' <summary>
''' Holds one contact record in memory and moves it to and from the database through stored
''' procedures. The constructors load it by ID, by email and password, or by email alone. Insert,
''' Update and Delete write it back, and so do their 2 variants. Compress and Decompress turn it
''' into a delimited string and back. Database errors are caught and stored in the Exception field
''' instead of being thrown, so callers must inspect that field after each call.
''' </summary>
Public Class clstblContact_row

  ''' <summary>
  ''' Receives the error caught by any constructor or method, and is also handed to the connection
  ''' helper. A later successful call does not reset it, so an earlier error stays visible until
  ''' replaced. Decompress can rebuild it as a plain exception holding only text.
  ''' </summary>
  Public Exception As Exception
  ''' <summary>
  ''' Rebuilt from the contact ID when a constructor loads a non-null ContactID, when LoadCorpAdmin
  ''' runs, or when the ContactID property is set. Insert and Decompress write the ID field directly
  ''' and leave this as it was.
  ''' </summary>
  Public tblSecurableItems As clstblSecurableItems
    ''' <summary>
    ''' Stays Nothing until LoadMyCustomers runs; the UserDataString getter reads it and fails while
    ''' it is Nothing.
    ''' </summary>
    Public tblCustomer As clstblCustomer

  ''' <summary>
  ''' Produces an empty contact. The value -1 marks "no ID" for ContactID and HintQuestionID, and
  ''' the write methods turn the hint question -1 into DBNull. Strings start as String.Empty rather
  ''' than Nothing, so the .Length tests in the write methods only meet Nothing if a property setter
  ''' assigns it.
  ''' </summary>
  Public Sub New()
    proContactID = -1
    proEmail = String.Empty
    proName = String.Empty
    proOffice = String.Empty
    proCell = String.Empty
    proPassword = String.Empty
    proHintQuestionID = -1
    proHintAnswer = String.Empty
    proIsPrimary = False
    proIsInstructor = False
    proUserDataString = String.Empty
    proIsCorpAdmin = False
    proDenyAllExceptFilePortal = False
    proefGCLogin = String.Empty
    proCurrentPassword = String.Empty
    proIsHelpDesk = False
    proIsZalvilixEmployee = False
    proIsHelpDeskAdmin = False
    proHelpDeskAlias = String.Empty
    tblSecurableItems = Nothing
    tblCustomer = Nothing
  End Sub

  ''' <summary>
  ''' Loads the contact with this ID through efs_GettblConatct. If no row comes back, the object
  ''' keeps the defaults assigned above, so ContactID -1 afterwards means either not found or
  ''' failed. Check Exception to tell the two apart.
  ''' </summary>
  Public Sub New(ByVal ContactID As Integer)
    proContactID = -1
    proEmail = String.Empty
    proName = String.Empty
    proOffice = String.Empty
    proCell = String.Empty
    proPassword = String.Empty
    proHintQuestionID = -1
    proHintAnswer = String.Empty
    proIsPrimary = False
    proIsInstructor = False
    proUserDataString = String.Empty
    proIsCorpAdmin = False
    proDenyAllExceptFilePortal = False
    proefGCLogin = String.Empty
    proCurrentPassword = String.Empty
    proIsHelpDesk = False
    proIsZalvilixEmployee = False
    proIsHelpDeskAdmin = False
    proHelpDeskAlias = String.Empty
    tblSecurableItems = Nothing
    tblCustomer = Nothing
    ' Declared before Try so the Finally block can reach them; they are still Nothing if the
    ' connection step fails.
    Dim cn As SqlConnection = Nothing
    Dim rs As SqlDataReader = Nothing
    Dim p As SqlParameter = Nothing
    Try
      ' The state test below covers a connection that comes back without being open; throwing
      ' there routes the error through the Catch into Exception.
      cn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      If (cn.State <> ConnectionState.Open) Then
        Exception = New System.Exception("Can not connect to the database.")
        Throw Exception
      End If
      'Next try to find this guy based on ID
      Dim command As SqlCommand = cn.CreateCommand
      ' The ID travels as a typed Int parameter, so it reaches the procedure as a value and is
      ' never spliced into SQL text.
      p = New SqlParameter
      p.ParameterName = "ContactID"
      p.SqlDbType = SqlDbType.Int
      p.SqlValue = ContactID
      command.Parameters.Add(p)
      ' CommandTimeout is in seconds, so the procedure may run for up to two minutes before
      ' SqlClient raises a timeout, which then lands in Exception.
      command.CommandTimeout = 120
      command.CommandText = "efs_GettblConatct"
      command.CommandType = CommandType.StoredProcedure
      rs = command.ExecuteReader
      ' Only the first row is read; any further rows the procedure returns are ignored.
      If (rs.HasRows = True) Then
        rs.Read()
        ' Securable items are built only when an ID is present, so a row with a null ContactID
        ' leaves tblSecurableItems as Nothing.
        If (rs.IsDBNull(rs.GetOrdinal("ContactID")) = False) Then
          proContactID = CType(rs.Item(rs.GetOrdinal("ContactID")), Integer)
          tblSecurableItems = New clstblSecurableItems(proContactID)
        End If
        ' Each nullable text column is copied only when it is not DBNull, so a null keeps the
        ' empty-string default instead of failing the CType cast.
        If (rs.IsDBNull(rs.GetOrdinal("Email")) = False) Then proEmail = CType(rs.Item(rs.GetOrdinal("Email")), String)
        If (rs.IsDBNull(rs.GetOrdinal("Name")) = False) Then proName = CType(rs.Item(rs.GetOrdinal("Name")), String)
        If (rs.IsDBNull(rs.GetOrdinal("Office")) = False) Then proOffice = CType(rs.Item(rs.GetOrdinal("Office")), String)
        If (rs.IsDBNull(rs.GetOrdinal("Cell")) = False) Then proCell = CType(rs.Item(rs.GetOrdinal("Cell")), String)
        ' The loaded password is also copied into proCurrentPassword, recording the value the
        ' database held at load time; the insert and update methods refresh that copy after a
        ' write.
        If (rs.IsDBNull(rs.GetOrdinal("Password")) = False) Then
          proPassword = CType(rs.Item(rs.GetOrdinal("Password")), String)
          proCurrentPassword = proPassword
        End If
        ' HintQuestionID stays -1 when the column is null, which is the sentinel the write methods
        ' turn back into DBNull.
        If (rs.IsDBNull(rs.GetOrdinal("HintQuestionID")) = False) Then proHintQuestionID = CType(rs.Item(rs.GetOrdinal("HintQuestionID")), Integer)
        If (rs.IsDBNull(rs.GetOrdinal("HintAnswer")) = False) Then proHintAnswer = CType(rs.Item(rs.GetOrdinal("HintAnswer")), String)
        If (rs.IsDBNull(rs.GetOrdinal("eFGCLogin")) = False) Then proefGCLogin = CType(rs.Item(rs.GetOrdinal("eFGCLogin")), String)
        If (rs.IsDBNull(rs.GetOrdinal("Alias")) = False) Then proHelpDeskAlias = CType(rs.Item(rs.GetOrdinal("Alias")), String)
        ' The flag columns are cast without a DBNull test. A null in any of them raises
        ' InvalidCastException, which the Catch stores in Exception, while every field already
        ' assigned above keeps its loaded value.
        proIsPrimary = CType(rs.Item(rs.GetOrdinal("IsPrimary")), Boolean)
        proIsInstructor = CType(rs.Item(rs.GetOrdinal("IsInstructor")), Boolean)
        proIsCorpAdmin = CType(rs.Item(rs.GetOrdinal("IsCorpAdmin")), Boolean)
        proDenyAllExceptFilePortal = CType(rs.Item(rs.GetOrdinal("DenyAllExceptFilePortal")), Boolean)
        proIsHelpDesk = CType(rs.Item(rs.GetOrdinal("IsHelpDesk")), Boolean)
        proIsZalvilixEmployee = CType(rs.Item(rs.GetOrdinal("IsZalvilixEmployee")), Boolean)
        proIsHelpDeskAdmin = CType(rs.Item(rs.GetOrdinal("IsHelpDeskAdmin")), Boolean)
      End If
    Catch ex As Exception
      ' The error is recorded, not rethrown, so the object is still constructed and the caller
      ' must check Exception.
      Exception = ex
    Finally
      ' rs is still Nothing when the failure happened before ExecuteReader. The empty Catch
      ' swallows the resulting NullReferenceException so that the connection below still gets
      ' closed.
      Try
        rs.Close()
      Catch ex As Exception
      End Try
      ' Same guard for cn, which is Nothing if obtaining the connection itself failed.
      Try
        cn.Close()
      Catch ex As Exception
      End Try
    End Try
  End Sub

  ''' <summary>
  ''' Looks up the contact through efs_GetUserByUsernameAndPassword, passing both values as
  ''' parameters; whether the pair matches is decided entirely by that procedure. When nothing
  ''' matches, ContactID stays -1, and Exception tells a database failure apart from a plain miss.
  ''' </summary>
  Public Sub New(ByVal eMail As String, ByVal Password As String)
    proContactID = -1
    proEmail = String.Empty
    proName = String.Empty
    proOffice = String.Empty
    proCell = String.Empty
    proPassword = String.Empty
    proHintQuestionID = -1
    proHintAnswer = String.Empty
    proIsPrimary = False
    proIsInstructor = False
    proUserDataString = String.Empty
    proIsCorpAdmin = False
    proDenyAllExceptFilePortal = False
    proefGCLogin = String.Empty
    proCurrentPassword = String.Empty
    proIsHelpDesk = False
    proIsZalvilixEmployee = False
    proIsHelpDeskAdmin = False
    proHelpDeskAlias = String.Empty
    tblSecurableItems = Nothing
    tblCustomer = Nothing
    Dim cn As SqlConnection = Nothing
    Dim rs As SqlDataReader = Nothing
    Dim p As SqlParameter = Nothing
    Try
      cn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      If (cn.State <> ConnectionState.Open) Then
        Exception = New System.Exception("Can not connect to the database.")
        Throw Exception
      End If
      Dim command As SqlCommand = cn.CreateCommand
      p = New SqlParameter
      p.ParameterName = "Email"
      p.SqlDbType = SqlDbType.VarChar
      ' The email is sent exactly as given, with no trimming or case change here, and as VarChar,
      ' while the write methods send it as NVarChar.
      p.SqlValue = eMail
      command.Parameters.Add(p)
      p = New SqlParameter
      p.ParameterName = "Password"
      p.SqlDbType = SqlDbType.VarChar
      p.SqlValue = Password
      command.Parameters.Add(p)
      command.CommandTimeout = 120
      command.CommandText = "efs_GetUserByUsernameAndPassword"
      command.CommandType = CommandType.StoredProcedure
      rs = command.ExecuteReader
      ' Rows are mapped exactly as in the ID constructor: nullable text columns keep their
      ' defaults, and the flag columns must be non-null.
      If (rs.HasRows = True) Then
        rs.Read()
        If (rs.IsDBNull(rs.GetOrdinal("ContactID")) = False) Then
          proContactID = CType(rs.Item(rs.GetOrdinal("ContactID")), Integer)
          tblSecurableItems = New clstblSecurableItems(proContactID)
        End If
        If (rs.IsDBNull(rs.GetOrdinal("Email")) = False) Then proEmail = CType(rs.Item(rs.GetOrdinal("Email")), String)
        If (rs.IsDBNull(rs.GetOrdinal("Name")) = False) Then proName = CType(rs.Item(rs.GetOrdinal("Name")), String)
        If (rs.IsDBNull(rs.GetOrdinal("Office")) = False) Then proOffice = CType(rs.Item(rs.GetOrdinal("Office")), String)
        If (rs.IsDBNull(rs.GetOrdinal("Cell")) = False) Then proCell = CType(rs.Item(rs.GetOrdinal("Cell")), String)
        If (rs.IsDBNull(rs.GetOrdinal("Password")) = False) Then
          proPassword = CType(rs.Item(rs.GetOrdinal("Password")), String)
          proCurrentPassword = proPassword
        End If
        If (rs.IsDBNull(rs.GetOrdinal("HintQuestionID")) = False) Then proHintQuestionID = CType(rs.Item(rs.GetOrdinal("HintQuestionID")), Integer)
        If (rs.IsDBNull(rs.GetOrdinal("HintAnswer")) = False) Then proHintAnswer = CType(rs.Item(rs.GetOrdinal("HintAnswer")), String)
        If (rs.IsDBNull(rs.GetOrdinal("eFGCLogin")) = False) Then proefGCLogin = CType(rs.Item(rs.GetOrdinal("eFGCLogin")), String)
        If (rs.IsDBNull(rs.GetOrdinal("Alias")) = False) Then proHelpDeskAlias = CType(rs.Item(rs.GetOrdinal("Alias")), String)
        proIsPrimary = CType(rs.Item(rs.GetOrdinal("IsPrimary")), Boolean)
        proIsInstructor = CType(rs.Item(rs.GetOrdinal("IsInstructor")), Boolean)
        proIsCorpAdmin = CType(rs.Item(rs.GetOrdinal("IsCorpAdmin")), Boolean)
        proDenyAllExceptFilePortal = CType(rs.Item(rs.GetOrdinal("DenyAllExceptFilePortal")), Boolean)
        proIsHelpDesk = CType(rs.Item(rs.GetOrdinal("IsHelpDesk")), Boolean)
        proIsZalvilixEmployee = CType(rs.Item(rs.GetOrdinal("IsZalvilixEmployee")), Boolean)
        proIsHelpDeskAdmin = CType(rs.Item(rs.GetOrdinal("IsHelpDeskAdmin")), Boolean)
      End If
    Catch ex As Exception
      Exception = ex
    Finally
      Try
        rs.Close()
      Catch ex As Exception
      End Try
      Try
        cn.Close()
      Catch ex As Exception
      End Try
    End Try
  End Sub

  ''' <summary>
  ''' Loads by email alone through efs_GetUserByeMail. Insert and Insert2 use this constructor to
  ''' read back the ContactID that the database gave a newly inserted contact.
  ''' </summary>
  Public Sub New(ByVal eMail As String)
    proContactID = -1
    proEmail = String.Empty
    proName = String.Empty
    proOffice = String.Empty
    proCell = String.Empty
    proPassword = String.Empty
    proHintQuestionID = -1
    proHintAnswer = String.Empty
    proIsPrimary = False
    proIsInstructor = False
    proUserDataString = String.Empty
    proIsCorpAdmin = False
    proDenyAllExceptFilePortal = False
    proefGCLogin = String.Empty
    proCurrentPassword = String.Empty
    proIsHelpDesk = False
    proIsZalvilixEmployee = False
    proIsHelpDeskAdmin = False
    proHelpDeskAlias = String.Empty
    tblSecurableItems = Nothing
    tblCustomer = Nothing
    Dim cn As SqlConnection = Nothing
    Dim rs As SqlDataReader = Nothing
    Dim p As SqlParameter = Nothing
    Try
      cn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      If (cn.State <> ConnectionState.Open) Then
        Exception = New System.Exception("Can not connect to the database.")
        Throw Exception
      End If
      Dim command As SqlCommand = cn.CreateCommand
      p = New SqlParameter
      p.ParameterName = "Email"
      p.SqlDbType = SqlDbType.VarChar
      p.SqlValue = eMail
      command.Parameters.Add(p)
      command.CommandTimeout = 120
      command.CommandText = "efs_GetUserByeMail"
      command.CommandType = CommandType.StoredProcedure
      rs = command.ExecuteReader
      ' When more than one row matches the email, only the first row returned is read.
      If (rs.HasRows = True) Then
        rs.Read()
        If (rs.IsDBNull(rs.GetOrdinal("ContactID")) = False) Then
          proContactID = CType(rs.Item(rs.GetOrdinal("ContactID")), Integer)
          tblSecurableItems = New clstblSecurableItems(proContactID)
        End If
        If (rs.IsDBNull(rs.GetOrdinal("Email")) = False) Then proEmail = CType(rs.Item(rs.GetOrdinal("Email")), String)
        If (rs.IsDBNull(rs.GetOrdinal("Name")) = False) Then proName = CType(rs.Item(rs.GetOrdinal("Name")), String)
        If (rs.IsDBNull(rs.GetOrdinal("Office")) = False) Then proOffice = CType(rs.Item(rs.GetOrdinal("Office")), String)
        If (rs.IsDBNull(rs.GetOrdinal("Cell")) = False) Then proCell = CType(rs.Item(rs.GetOrdinal("Cell")), String)
        If (rs.IsDBNull(rs.GetOrdinal("Password")) = False) Then
          proPassword = CType(rs.Item(rs.GetOrdinal("Password")), String)
          proCurrentPassword = proPassword
        End If
        If (rs.IsDBNull(rs.GetOrdinal("HintQuestionID")) = False) Then proHintQuestionID = CType(rs.Item(rs.GetOrdinal("HintQuestionID")), Integer)
        If (rs.IsDBNull(rs.GetOrdinal("HintAnswer")) = False) Then proHintAnswer = CType(rs.Item(rs.GetOrdinal("HintAnswer")), String)
        If (rs.IsDBNull(rs.GetOrdinal("eFGCLogin")) = False) Then proefGCLogin = CType(rs.Item(rs.GetOrdinal("eFGCLogin")), String)
        If (rs.IsDBNull(rs.GetOrdinal("Alias")) = False) Then proHelpDeskAlias = CType(rs.Item(rs.GetOrdinal("Alias")), String)
        proIsPrimary = CType(rs.Item(rs.GetOrdinal("IsPrimary")), Boolean)
        proIsInstructor = CType(rs.Item(rs.GetOrdinal("IsInstructor")), Boolean)
        proIsCorpAdmin = CType(rs.Item(rs.GetOrdinal("IsCorpAdmin")), Boolean)
        proDenyAllExceptFilePortal = CType(rs.Item(rs.GetOrdinal("DenyAllExceptFilePortal")), Boolean)
        proIsHelpDesk = CType(rs.Item(rs.GetOrdinal("IsHelpDesk")), Boolean)
        proIsZalvilixEmployee = CType(rs.Item(rs.GetOrdinal("IsZalvilixEmployee")), Boolean)
        proIsHelpDeskAdmin = CType(rs.Item(rs.GetOrdinal("IsHelpDeskAdmin")), Boolean)
      End If
    Catch ex As Exception
      Exception = ex
    Finally
      Try
        rs.Close()
      Catch ex As Exception
      End Try
      Try
        cn.Close()
      Catch ex As Exception
      End Try
    End Try
  End Sub

#Region "Properties"
    Dim proDenyAllExceptFilePortal As Boolean
    ''' <summary>
    ''' Sent by Insert and Update but left out by Insert2 and Update2. Like the other backing
    ''' fields, its field is also written directly by the constructors, LoadCorpAdmin and
    ''' Decompress, bypassing this setter.
    ''' </summary>
    Public Property DenyAllExceptFilePortal As Boolean
        Get
            Return proDenyAllExceptFilePortal
        End Get
        Set(ByVal value As Boolean)
            proDenyAllExceptFilePortal = value
        End Set
    End Property

  Dim proIsInstructor As Boolean
  Public Property IsInstructor As Boolean
    Get
      Return proIsInstructor
    End Get
    Set(ByVal value As Boolean)
      proIsInstructor = value
    End Set
  End Property

  ''' <summary>
  ''' Set only by Decompress and written out by Compress; the UserDataString property below does not
  ''' read it.
  ''' </summary>
  Dim proUserDataString As String
  Public ReadOnly Property UserDataString As String
    Get
      Dim configidx As Integer = tblCustomer.GetCustomerKey(1)
      Return tblCustomer(configidx).CustomerID & "|" & proContactID & "|" & proEmail & "|" & proPassword & "|" & tblCustomer(configidx).Name
    End Get
  End Property

  Dim proIsPrimary As Boolean
  Public Property IsPrimary As Boolean
    Get
      Return proIsPrimary
    End Get
    Set(ByVal value As Boolean)
      proIsPrimary = value
    End Set
  End Property

  ''' <summary>
  ''' The value -1 means no contact has been loaded or saved. Update and Delete send this value as
  ''' it stands, so calling them on an unloaded object sends -1 to the procedure.
  ''' </summary>
  Dim proContactID As Integer = -1
  Public Property ContactID As Integer
    Get
      Return proContactID
    End Get
    Set(ByVal Value As Integer)
      proContactID = Value
      tblSecurableItems = New clstblSecurableItems(proContactID)
    End Set
  End Property

  Dim proEmail As String = String.Empty
  Public Property Email() As String
    Get
      Return proEmail
    End Get
    Set(ByVal Value As String)
      proEmail = Value
    End Set
  End Property

  Dim proName As String = String.Empty
  Public Property Name() As String
    Get
      Return proName
    End Get
    Set(ByVal Value As String)
      proName = Value
    End Set
  End Property

  Dim proOffice As String = String.Empty
  Public Property Office() As String
    Get
      Return proOffice
    End Get
    Set(ByVal Value As String)
      proOffice = Value
    End Set
  End Property

  Dim proCell As String = String.Empty
  Public Property Cell() As String
    Get
      Return proCell
    End Get
    Set(ByVal Value As String)
      proCell = Value
    End Set
  End Property

  ''' <summary>
  ''' Empty means no password. Insert and Insert2 then send a value from clsPassword.Create(8)
  ''' instead, while Update and Update2 send DBNull.
  ''' </summary>
  Dim proPassword As String = String.Empty
  Public Property Password() As String
    Get
      Return proPassword
    End Get
    Set(ByVal Value As String)
      proPassword = Value
    End Set
  End Property

  ''' <summary>
  ''' The value -1 is the "no hint question" sentinel. Insert and Update turn it into DBNull, and
  ''' Insert2 and Update2 do not send this field at all.
  ''' </summary>
  Dim proHintQuestionID As Integer = -1
  Public Property HintQuestionID() As Integer
    Get
      Return proHintQuestionID
    End Get
    Set(ByVal Value As Integer)
      proHintQuestionID = Value
    End Set
  End Property

  ''' <summary>
  ''' Empty is sent as DBNull by Insert and Update; Insert2 and Update2 leave it out.
  ''' </summary>
  Dim proHintAnswer As String = String.Empty
  Public Property HintAnswer() As String
    Get
      Return proHintAnswer
    End Get
    Set(ByVal Value As String)
      proHintAnswer = Value
    End Set
  End Property

  ''' <summary>
  ''' Every write method sends an empty value as DBNull.
  ''' </summary>
  Dim proefGCLogin As String = String.Empty
  Public Property eFGCLogin() As String
    Get
      Return proefGCLogin
    End Get
    Set(ByVal value As String)
      proefGCLogin = value
    End Set
  End Property

  ''' <summary>
  ''' LoadCorpAdmin loads the first row with this flag set.
  ''' </summary>
  Dim proIsCorpAdmin As Boolean
  Public Property IsCorpAdmin As Boolean
    Get
      Return proIsCorpAdmin
    End Get
    Set(ByVal Value As Boolean)
      proIsCorpAdmin = Value
    End Set
  End Property

    ''' <summary>
    ''' Holds the password as last read from or written to the database. It is refreshed after a
    ''' load that finds a non-null password and after a successful Insert, Insert2, Update or
    ''' Update2. No property here exposes it, LoadCorpAdmin does not touch it, and Compress leaves
    ''' it out.
    ''' </summary>
    Dim proCurrentPassword As String = String.Empty

    Dim proIsHelpDesk As Boolean = False
    Public Property IsHelpDesk As Boolean
        Get
            Return proIsHelpDesk
        End Get
        Set(ByVal value As Boolean)
            proIsHelpDesk = value
        End Set
    End Property

    Dim proIsZalvilixEmployee As Boolean = False
    Public Property IsZalvilixEmployee As Boolean
        Get
            Return proIsZalvilixEmployee
        End Get
        Set(ByVal value As Boolean)
            proIsZalvilixEmployee = value
        End Set
    End Property

    ''' <summary>
    ''' Only Insert2 and Update2 send this flag; Insert and Update omit it, and LoadCorpAdmin does
    ''' not read it.
    ''' </summary>
    Dim proIsHelpDeskAdmin As Boolean
    Public Property IsHelpDeskAdmin As Boolean
        Get
            Return proIsHelpDeskAdmin
        End Get
        Set(ByVal value As Boolean)
            proIsHelpDeskAdmin = value
        End Set
    End Property

    ''' <summary>
    ''' Filled from the Alias column by the constructors; only Insert2 and Update2 include it among
    ''' their parameters.
    ''' </summary>
    Dim proHelpDeskAlias As String = String.Empty
    Public Property HelpDeskAlias() As String
        Get
            Return proHelpDeskAlias
        End Get
        Set(ByVal Value As String)
            proHelpDeskAlias = Value
        End Set
    End Property

#End Region

#Region "CRUD Methods"
  ''' <summary>
  ''' Creates the contact under the given customer through efs_INStblContact, then reloads it by
  ''' email to learn the new ContactID. Empty optional text fields and the hint question -1 go as
  ''' DBNull. IsHelpDeskAdmin and the alias are not sent.
  ''' </summary>
  Public Sub Insert(ByVal CustomerID As Integer)
    Dim cn As SqlConnection = Nothing
    Try
      'First see if a contact exists
      Dim testContact As clstblContact = New clstblContact()
      testContact.ContactExists(proEmail)
      ' The connection is opened only after the existence check, so if that check throws, Finally
      ' meets cn as Nothing and its inner Try absorbs the failed Close.
      cn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      If (cn.State <> ConnectionState.Open) Then
        Exception = New System.Exception("Can not connect to the database.")
        Throw Exception
      End If
      Dim command As SqlCommand = cn.CreateCommand
      Dim p As SqlParameter
      ' Holds a second contact row, used only to read back the new ID.
      Dim rs As clstblContact_row
      p = New SqlParameter
      p.ParameterName = "CustomerID"
      p.SqlDbType = SqlDbType.Int
      p.SqlValue = CustomerID
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "Email"
      ' Text values go as NVarChar here, unlike the VarChar parameters of the lookup constructors.
      p.SqlDbType = SqlDbType.NVarChar
      p.SqlValue = proEmail
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "Name"
      p.SqlDbType = SqlDbType.NVarChar
      p.SqlValue = proName
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "Office"
      p.SqlDbType = SqlDbType.NVarChar
      ' An empty office becomes SQL NULL rather than an empty string; the same rule is applied to
      ' cell, hint answer and eFGCLogin below.
      If (proOffice.Length = 0) Then p.SqlValue = DBNull.Value Else p.SqlValue = proOffice
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "Cell"
      p.SqlDbType = SqlDbType.NVarChar
      If (proCell.Length = 0) Then p.SqlValue = DBNull.Value Else p.SqlValue = proCell
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "Password"
      p.SqlDbType = SqlDbType.NVarChar
      ' Only the parameter receives the generated value. proPassword stays empty, and so does
      ' proCurrentPassword at the end of this method.
      If (proPassword.Length = 0) Then p.SqlValue = zalvilix.security.clsPassword.Create(8) Else p.SqlValue = proPassword
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "HintQuestionID"
      p.SqlDbType = SqlDbType.Int
      ' The sentinel -1 becomes DBNull, so no hint question is stored.
      If (proHintQuestionID = -1) Then p.SqlValue = DBNull.Value Else p.SqlValue = proHintQuestionID
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "HintAnswer"
      p.SqlDbType = SqlDbType.NVarChar
      If (proHintAnswer.Length = 0) Then p.SqlValue = DBNull.Value Else p.SqlValue = proHintAnswer
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "IsPrimary"
      p.SqlDbType = SqlDbType.Bit
      p.SqlValue = proIsPrimary
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "IsInstructor"
      p.SqlDbType = SqlDbType.Bit
      p.SqlValue = proIsInstructor
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "IsCorpAdmin"
      p.SqlDbType = SqlDbType.Bit
      p.SqlValue = proIsCorpAdmin
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "DenyAllExceptFilePortal"
      p.SqlDbType = SqlDbType.Bit
      p.SqlValue = proDenyAllExceptFilePortal
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "eFGCLogin"
      p.SqlDbType = SqlDbType.NVarChar
      If proefGCLogin.Length = 0 Then p.SqlValue = DBNull.Value Else p.SqlValue = proefGCLogin
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "IsHelpDesk"
      p.SqlDbType = SqlDbType.Bit
      p.SqlValue = proIsHelpDesk
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "IsZalvilixEmployee"
      p.SqlDbType = SqlDbType.Bit
      p.SqlValue = proIsZalvilixEmployee
      command.Parameters.Add(p)

      command.CommandTimeout = 120
      command.CommandText = "efs_INStblContact"
      command.CommandType = CommandType.StoredProcedure
      ' If this throws, the read-back below is skipped and proContactID keeps its earlier value.
      command.ExecuteNonQuery()
      ' A fresh lookup by email supplies the ID the insert produced; it opens its own connection
      ' while cn is still open. If no row matches the email, the read-back yields -1. If several
      ' contacts share the email, the first row returned wins.
      rs = New clstblContact_row(proEmail)
      ' The ID is copied into the field rather than through the property, so tblSecurableItems on
      ' this object is not rebuilt. Errors from the read-back stay in that row's Exception and are
      ' not copied here.
      If (rs Is Nothing = False) Then proContactID = rs.ContactID
      proCurrentPassword = proPassword
    Catch ex As Exception
      Exception = ex
    Finally
      Try
        cn.Close()
      Catch ex As Exception
      End Try
    End Try
  End Sub

  ''' <summary>
  ''' Writes the fields back through efs_UPDtblContact, keyed by proContactID. Unlike Insert, an
  ''' empty password is sent as DBNull rather than replaced with a generated one. IsHelpDeskAdmin
  ''' and the alias are not sent.
  ''' </summary>
  Public Sub Update()
    Dim cn As SqlConnection = Nothing
    Try
      cn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      If (cn.State <> ConnectionState.Open) Then
        Exception = New System.Exception("Can not connect to the database.")
        Throw Exception
      End If
      Dim command As SqlCommand = cn.CreateCommand
      Dim p As SqlParameter
      p = New SqlParameter
      p.ParameterName = "ContactID"
      p.SqlDbType = SqlDbType.Int
      ' proContactID should already hold a loaded or inserted ID; -1 is sent unchanged.
      p.SqlValue = proContactID
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "Email"
      p.SqlDbType = SqlDbType.NVarChar
      p.SqlValue = proEmail
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "Name"
      p.SqlDbType = SqlDbType.NVarChar
      p.SqlValue = proName
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "Office"
      p.SqlDbType = SqlDbType.NVarChar
      If proOffice.Length = 0 Then p.SqlValue = DBNull.Value Else p.SqlValue = proOffice
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "Cell"
      p.SqlDbType = SqlDbType.NVarChar
      If proCell.Length = 0 Then p.SqlValue = DBNull.Value Else p.SqlValue = proCell
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "Password"
      p.SqlDbType = SqlDbType.NVarChar
      If proPassword.Length = 0 Then p.SqlValue = DBNull.Value Else p.SqlValue = proPassword
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "HintQuestionID"
      p.SqlDbType = SqlDbType.Int
      If proHintQuestionID = -1 Then p.SqlValue = DBNull.Value Else p.SqlValue = proHintQuestionID
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "HintAnswer"
      p.SqlDbType = SqlDbType.NVarChar
      If proHintAnswer.Length = 0 Then p.SqlValue = DBNull.Value Else p.SqlValue = proHintAnswer
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "IsPrimary"
      p.SqlDbType = SqlDbType.Bit
      p.SqlValue = proIsPrimary
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "IsInstructor"
      p.SqlDbType = SqlDbType.Bit
      p.SqlValue = proIsInstructor
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "IsCorpAdmin"
      p.SqlDbType = SqlDbType.Bit
      p.SqlValue = proIsCorpAdmin
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "DenyAllExceptFilePortal"
      p.SqlDbType = SqlDbType.Bit
      p.SqlValue = proDenyAllExceptFilePortal
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "eFGCLogin"
      p.SqlDbType = SqlDbType.NVarChar
      If proefGCLogin.Length = 0 Then p.SqlValue = DBNull.Value Else p.SqlValue = proefGCLogin
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "IsHelpDesk"
      p.SqlDbType = SqlDbType.Bit
      p.SqlValue = proIsHelpDesk
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "IsZalvilixEmployee"
      p.SqlDbType = SqlDbType.Bit
      p.SqlValue = proIsZalvilixEmployee
      command.Parameters.Add(p)
      command.CommandTimeout = 120
      command.CommandText = "efs_UPDtblContact"
      command.CommandType = CommandType.StoredProcedure
      command.ExecuteNonQuery()
      ' Reached only when ExecuteNonQuery did not throw, so proCurrentPassword follows the last
      ' successful write, even when that password was empty.
      proCurrentPassword = proPassword
    Catch ex As Exception
      Exception = ex
    Finally
      Try
        cn.Close()
      Catch ex As Exception
      End Try
    End Try
  End Sub

  ''' <summary>
  ''' Sends both the customer ID and this contact's ID to efs_DELtblContact. The in-memory fields,
  ''' including proContactID, are left as they were, so the object still looks loaded after a
  ''' successful delete.
  ''' </summary>
  Public Sub Delete(ByVal CustomerID As Integer)
    Dim cn As SqlConnection = Nothing
    Dim p As SqlParameter = Nothing
    Try
      cn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      If (cn.State <> ConnectionState.Open) Then
        Exception = New System.Exception("Can not connect to the database.")
        Throw Exception
      End If
      Dim command As SqlCommand = cn.CreateCommand
      p = New SqlParameter
      p.ParameterName = "CustomerID"
      p.SqlDbType = SqlDbType.Int
      p.SqlValue = CustomerID
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "ContactID"
      p.SqlDbType = SqlDbType.Int
      p.SqlValue = proContactID
      command.Parameters.Add(p)
      command.CommandTimeout = 120
      command.CommandText = "efs_DELtblContact"
      command.CommandType = CommandType.StoredProcedure
      command.ExecuteNonQuery()
    Catch ex As Exception
      Exception = ex
    Finally
      Try
        cn.Close()
      Catch ex As Exception
      End Try
    End Try
  End Sub
#End Region


  ''' <summary>
  ''' Replaces tblCustomer with a new clstblCustomer built from the efs_GETMyCustomers procedure
  ''' name, the stored-procedure command type and a single ContactID parameter, using the
  ''' zalvilix.sql parameter wrapper. There is no Try here, so anything thrown while building it
  ''' reaches the caller instead of Exception. Run it after the ID is known and before
  ''' UserDataString is read.
  ''' </summary>
  Public Sub LoadMyCustomers()
    Dim parms As zalvilix.sql.Parms = New zalvilix.sql.Parms
    Dim p As zalvilix.sql.Parm

    p = New zalvilix.sql.Parm
    p.Name = "ContactID"
    p.DataType = SqlDbType.Int
    p.Value = proContactID
    parms.Add(p)
    tblCustomer = New zalvilix.myefaact.clstblCustomer("efs_GETMyCustomers", CommandType.StoredProcedure, parms)
  End Sub

  ''' <summary>
  ''' Overwrites this object with the first tblContact row whose IsCorpAdmin flag is set, using
  ''' inline SQL. It reads fewer columns than the constructors: eFGCLogin, Alias and IsHelpDeskAdmin
  ''' keep whatever the object already held. When no such row exists, nothing changes.
  ''' </summary>
  Public Sub LoadCorpAdmin()
    Dim cnSupport As SqlConnection = Nothing
    Dim rsContact As SqlDataReader = Nothing
    Try
      cnSupport = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      If (cnSupport.State <> ConnectionState.Open) Then
        Exception = New System.Exception("Can not connect to the database.")
        Throw Exception
      End If

      Dim commandContact As SqlCommand = cnSupport.CreateCommand
      commandContact.CommandTimeout = 120
      ' The query text is fixed and takes no input, so it needs no parameters. TOP 1 without ORDER
      ' BY lets the server choose which matching row comes back.
      commandContact.CommandText = "SELECT TOP 1 * FROM tblContact WHERE IsCorpAdmin = 1"
      commandContact.CommandType = CommandType.Text
      rsContact = commandContact.ExecuteReader()
      If (rsContact.HasRows = True) Then
        rsContact.Read()
        ' Uses the ContactID property rather than the field, so the setter rebuilds
        ' tblSecurableItems for the loaded admin.
        If (rsContact.IsDBNull(rsContact.GetOrdinal("ContactID")) = False) Then ContactID = CType(rsContact.Item(rsContact.GetOrdinal("ContactID")), Integer)
        If (rsContact.IsDBNull(rsContact.GetOrdinal("Email")) = False) Then proEmail = CType(rsContact.Item(rsContact.GetOrdinal("Email")), String)
        If (rsContact.IsDBNull(rsContact.GetOrdinal("Name")) = False) Then proName = CType(rsContact.Item(rsContact.GetOrdinal("Name")), String)
        If (rsContact.IsDBNull(rsContact.GetOrdinal("Office")) = False) Then proOffice = CType(rsContact.Item(rsContact.GetOrdinal("Office")), String)
        If (rsContact.IsDBNull(rsContact.GetOrdinal("Cell")) = False) Then proCell = CType(rsContact.Item(rsContact.GetOrdinal("Cell")), String)
        If (rsContact.IsDBNull(rsContact.GetOrdinal("Password")) = False) Then proPassword = CType(rsContact.Item(rsContact.GetOrdinal("Password")), String)
        If (rsContact.IsDBNull(rsContact.GetOrdinal("HintQuestionID")) = False) Then proHintQuestionID = CType(rsContact.Item(rsContact.GetOrdinal("HintQuestionID")), Integer)
        If (rsContact.IsDBNull(rsContact.GetOrdinal("HintAnswer")) = False) Then proHintAnswer = CType(rsContact.Item(rsContact.GetOrdinal("HintAnswer")), String)
        ' As in the constructors, these flag columns must be non-null; otherwise the cast fails
        ' and the remaining assignments are skipped.
        proIsPrimary = CType(rsContact.Item(rsContact.GetOrdinal("IsPrimary")), Boolean)
        proIsInstructor = CType(rsContact.Item(rsContact.GetOrdinal("IsInstructor")), Boolean)
        proIsCorpAdmin = CType(rsContact.Item(rsContact.GetOrdinal("IsCorpAdmin")), Boolean)
        proDenyAllExceptFilePortal = CType(rsContact.Item(rsContact.GetOrdinal("DenyAllExceptFilePortal")), Boolean)
        proIsHelpDesk = CType(rsContact.Item(rsContact.GetOrdinal("IsHelpDesk")), Boolean)
        proIsZalvilixEmployee = CType(rsContact.Item(rsContact.GetOrdinal("IsZalvilixEmployee")), Boolean)
      End If
    Catch ex As Exception
      ' Fields assigned before the failure keep their new values alongside the recorded error.
      Exception = ex
    Finally
      Try
        rsContact.Close()
      Catch ex As Exception
      End Try
      Try
        cnSupport.Close()
      Catch ex As Exception

      End Try
    End Try

  End Sub

  Public Function Compress() As String
    Dim lExceptionText As String = String.Empty
    ' Only text survives: ToString folds the exception's type name, message and stack trace into
    ' one value.
    If (Exception Is Nothing = False) Then
      lExceptionText = Exception.ToString
    End If
    Dim Value As String = "proContactID" & Chr(191) & proContactID & Chr(192)
    Value = Value & "proEmail" & Chr(191) & proEmail & Chr(192)
    Value = Value & "proName" & Chr(191) & proName & Chr(192)
    Value = Value & "proOffice" & Chr(191) & proOffice & Chr(192)
    Value = Value & "proCell" & Chr(191) & proCell & Chr(192)
    Value = Value & "proPassword" & Chr(191) & proPassword & Chr(192)
    Value = Value & "proHintQuestionID" & Chr(191) & proHintQuestionID.ToString & Chr(192)
    Value = Value & "proHintAnswer" & Chr(191) & proHintAnswer & Chr(192)
    Value = Value & "proIsPrimary" & Chr(191) & proIsPrimary.ToString & Chr(192)
    Value = Value & "proIsInstructor" & Chr(191) & proIsInstructor.ToString & Chr(192)
    ' Writes the stored proUserDataString field rather than the UserDataString property, so this
    ' call does not need tblCustomer to be loaded.
    Value = Value & "proUserDataString" & Chr(191) & proUserDataString & Chr(192)
    Value = Value & "proIsCorpAdmin" & Chr(191) & proIsCorpAdmin.ToString & Chr(192)
    Value = Value & "proDenyAllExceptFilePortal" & Chr(191) & proDenyAllExceptFilePortal.ToString & Chr(192)
    Value = Value & "proefGCLogin" & Chr(191) & proefGCLogin & Chr(192)
    Value = Value & "proIsHelpDesk" & Chr(191) & proIsHelpDesk.ToString & Chr(192)
    Value = Value & "proIsZalvilixEmployee" & Chr(191) & proIsZalvilixEmployee.ToString & Chr(192)
    Value = Value & "proIsHelpDeskAdmin" & Chr(191) & proIsHelpDeskAdmin.ToString & Chr(192)
    Value = Value & "proHelpDeskAlias" & Chr(191) & proHelpDeskAlias & Chr(192)
    ' No Chr(192) follows the last pair, so splitting the result produces no empty trailing piece.
    Value = Value & "Exception" & Chr(191) & lExceptionText
    Return Value
  End Function

  ''' <summary>
  ''' Reverses Compress: it splits the text into pairs on Chr(192), splits each pair on Chr(191),
  ''' and assigns the value by field name. Names it does not recognize are skipped, fields missing
  ''' from the string keep their current values, and an empty string changes nothing.
  ''' </summary>
  Public Sub Decompress(ByVal Value As String)
    If Value.Length > 0 Then
      Dim fields() As String = Value.Split(Chr(192))
      Dim fcounter As Integer
      Dim subfields() As String
      ' A piece without a Chr(191) splits into one element; if its name matches a case, reading
      ' subfields(1) throws IndexOutOfRangeException, which is not caught here. A piece with extra
      ' Chr(191) characters keeps only the text between the first and second of them.
      For fcounter = 0 To fields.Length - 1
        subfields = fields(fcounter).Split(Chr(191))
        Select Case subfields(0)
          Case "proContactID"
            ' Written straight to the field, so tblSecurableItems is not rebuilt for the restored
            ' ID. Non-numeric text makes the cast throw, uncaught, to the caller.
            proContactID = CType(subfields(1), Integer)
          Case "proEmail"
            proEmail = subfields(1)
          Case "proName"
            proName = subfields(1)
          Case "proOffice"
            proOffice = subfields(1)
          Case "proCell"
            proCell = subfields(1)
          Case "proPassword"
            proPassword = subfields(1)
          Case "proHintQuestionID"
            proHintQuestionID = CType(subfields(1), Integer)
          Case "proHintAnswer"
            proHintAnswer = subfields(1)
          Case "proIsPrimary"
            ' CType accepts the True and False text that Compress writes; any other text raises
            ' InvalidCastException here.
            proIsPrimary = CType(subfields(1), Boolean)
          Case "proIsInstructor"
            proIsInstructor = CType(subfields(1), Boolean)
          Case "proUserDataString"
            proUserDataString = subfields(1)
          Case "proIsCorpAdmin"
            proIsCorpAdmin = CType(subfields(1), Boolean)
          Case "proDenyAllExceptFilePortal"
            proDenyAllExceptFilePortal = CType(subfields(1), Boolean)
          Case "proefGCLogin"
            proefGCLogin = subfields(1)
          Case "proIsHelpDesk"
            proIsHelpDesk = CType(subfields(1), Boolean)
          Case "proIsZalvilixEmployee"
            proIsZalvilixEmployee = CType(subfields(1), Boolean)
          Case "proIsHelpDeskAdmin"
            proIsHelpDeskAdmin = CType(subfields(1), Boolean)
          Case "proHelpDeskAlias"
            proHelpDeskAlias = subfields(1)
          Case "Exception"
            ' Empty text means no exception was saved, so Exception is left as it was. Otherwise
            ' the whole saved text becomes the message of a plain System.Exception, and the
            ' original exception type is not restored.
            If (subfields(1).Length > 0) Then Exception = New System.Exception(subfields(1))
        End Select
      Next
    End If
  End Sub

#Region ""

  ''' <summary>
  ''' Follows the same steps as Insert but calls efs_INStblContact2 with a different parameter set.
  ''' HintQuestionID, HintAnswer and DenyAllExceptFilePortal are left out, while IsHelpDeskAdmin and
  ''' Alias are added. The new ID is read back by email exactly as in Insert.
  ''' </summary>
  Public Sub Insert2(ByVal CustomerID As Integer)
        Dim cn As SqlConnection = Nothing
        Try
            'First see if a contact exists
            Dim testContact As clstblContact = New clstblContact()
            testContact.ContactExists(proEmail)
            cn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If (cn.State <> ConnectionState.Open) Then
                Exception = New System.Exception("Can not connect to the database.")
                Throw Exception
            End If
            Dim command As SqlCommand = cn.CreateCommand
            Dim p As SqlParameter
            Dim rs As clstblContact_row
            p = New SqlParameter
            p.ParameterName = "CustomerID"
            p.SqlDbType = SqlDbType.Int
            p.SqlValue = CustomerID
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "Email"
            p.SqlDbType = SqlDbType.NVarChar
            p.SqlValue = proEmail
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "Name"
            p.SqlDbType = SqlDbType.NVarChar
            p.SqlValue = proName
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "Office"
            p.SqlDbType = SqlDbType.NVarChar
            If (proOffice.Length = 0) Then p.SqlValue = DBNull.Value Else p.SqlValue = proOffice
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "Cell"
            p.SqlDbType = SqlDbType.NVarChar
            If (proCell.Length = 0) Then p.SqlValue = DBNull.Value Else p.SqlValue = proCell
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "Password"
            p.SqlDbType = SqlDbType.NVarChar
            ' As in Insert, the generated password goes only into the parameter; proPassword stays
            ' empty.
            If (proPassword.Length = 0) Then p.SqlValue = zalvilix.security.clsPassword.Create(8) Else p.SqlValue = proPassword
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "IsPrimary"
            p.SqlDbType = SqlDbType.Bit
            p.SqlValue = proIsPrimary
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "IsInstructor"
            p.SqlDbType = SqlDbType.Bit
            p.SqlValue = proIsInstructor
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "IsCorpAdmin"
            p.SqlDbType = SqlDbType.Bit
            p.SqlValue = proIsCorpAdmin
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "eFGCLogin"
            p.SqlDbType = SqlDbType.NVarChar
            If proefGCLogin.Length = 0 Then p.SqlValue = DBNull.Value Else p.SqlValue = proefGCLogin
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "IsHelpDesk"
            p.SqlDbType = SqlDbType.Bit
            p.SqlValue = proIsHelpDesk
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "IsZalvilixEmployee"
            p.SqlDbType = SqlDbType.Bit
            p.SqlValue = proIsZalvilixEmployee
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "IsHelpDeskAdmin"
            p.SqlDbType = SqlDbType.Bit
            p.SqlValue = proIsHelpDeskAdmin
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "Alias"
            p.SqlDbType = SqlDbType.NVarChar
            ' The null branch sets Value while the other branch sets SqlValue; either one sets the
            ' value sent for this parameter.
            If (proHelpDeskAlias.Length = 0) Then p.Value = DBNull.Value Else p.SqlValue = proHelpDeskAlias
            command.Parameters.Add(p)

            command.CommandTimeout = 120
            command.CommandText = "efs_INStblContact2"
            command.CommandType = CommandType.StoredProcedure
            command.ExecuteNonQuery()
            rs = New clstblContact_row(proEmail)
            If (rs Is Nothing = False) Then proContactID = rs.ContactID
            proCurrentPassword = proPassword
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                cn.Close()
            Catch ex As Exception
            End Try
        End Try
  End Sub

  ''' <summary>
  ''' Follows the same steps as Update but calls efs_UPDtblContact2, with the same parameter set as
  ''' Insert2: no hint question, hint answer or DenyAllExceptFilePortal, plus IsHelpDeskAdmin and
  ''' Alias.
  ''' </summary>
  Public Sub Update2()
        Dim cn As SqlConnection = Nothing
        Try
            cn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If (cn.State <> ConnectionState.Open) Then
                Exception = New System.Exception("Can not connect to the database.")
                Throw Exception
            End If
            Dim command As SqlCommand = cn.CreateCommand
            Dim p As SqlParameter
            p = New SqlParameter
            p.ParameterName = "ContactID"
            p.SqlDbType = SqlDbType.Int
            ' -1 is sent unchanged when nothing has been loaded or inserted.
            p.SqlValue = proContactID
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "Email"
            p.SqlDbType = SqlDbType.NVarChar
            p.SqlValue = proEmail
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "Name"
            p.SqlDbType = SqlDbType.NVarChar
            p.SqlValue = proName
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "Office"
            p.SqlDbType = SqlDbType.NVarChar
            If proOffice.Length = 0 Then p.SqlValue = DBNull.Value Else p.SqlValue = proOffice
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "Cell"
            p.SqlDbType = SqlDbType.NVarChar
            If proCell.Length = 0 Then p.SqlValue = DBNull.Value Else p.SqlValue = proCell
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "Password"
            p.SqlDbType = SqlDbType.NVarChar
            If proPassword.Length = 0 Then p.SqlValue = DBNull.Value Else p.SqlValue = proPassword
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "IsPrimary"
            p.SqlDbType = SqlDbType.Bit
            p.SqlValue = proIsPrimary
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "IsInstructor"
            p.SqlDbType = SqlDbType.Bit
            p.SqlValue = proIsInstructor
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "IsCorpAdmin"
            p.SqlDbType = SqlDbType.Bit
            p.SqlValue = proIsCorpAdmin
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "eFGCLogin"
            p.SqlDbType = SqlDbType.NVarChar
            If proefGCLogin.Length = 0 Then p.SqlValue = DBNull.Value Else p.SqlValue = proefGCLogin
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "IsHelpDesk"
            p.SqlDbType = SqlDbType.Bit
            p.SqlValue = proIsHelpDesk
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "IsZalvilixEmployee"
            p.SqlDbType = SqlDbType.Bit
            p.SqlValue = proIsZalvilixEmployee
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "IsHelpDeskAdmin"
            p.SqlDbType = SqlDbType.Bit
            p.SqlValue = proIsHelpDeskAdmin
            command.Parameters.Add(p)

            p = New SqlParameter
            p.ParameterName = "Alias"
            p.SqlDbType = SqlDbType.NVarChar
            If (proHelpDeskAlias.Length = 0) Then p.Value = DBNull.Value Else p.SqlValue = proHelpDeskAlias
            command.Parameters.Add(p)

            command.CommandTimeout = 120
            command.CommandText = "efs_UPDtblContact2"
            command.CommandType = CommandType.StoredProcedure
            command.ExecuteNonQuery()
            ' Runs only after the update succeeded, so a failed write leaves the earlier
            ' proCurrentPassword in place.
            proCurrentPassword = proPassword
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                cn.Close()
            Catch ex As Exception
            End Try
        End Try
  End Sub


  ''' <summary>
  ''' Same as Delete apart from the procedure, efs_DELtblContact2; the in-memory fields, including
  ''' proContactID, are left as they were.
  ''' </summary>
  Public Sub Delete2(ByVal CustomerID As Integer)
    Dim cn As SqlConnection = Nothing
    Dim p As SqlParameter = Nothing
    Try
      cn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      If (cn.State <> ConnectionState.Open) Then
        Exception = New System.Exception("Can not connect to the database.")
        Throw Exception
      End If
      Dim command As SqlCommand = cn.CreateCommand
      p = New SqlParameter
      p.ParameterName = "CustomerID"
      p.SqlDbType = SqlDbType.Int
      p.SqlValue = CustomerID
      command.Parameters.Add(p)

      p = New SqlParameter
      p.ParameterName = "ContactID"
      p.SqlDbType = SqlDbType.Int
      p.SqlValue = proContactID
      command.Parameters.Add(p)
      command.CommandTimeout = 120
      command.CommandText = "efs_DELtblContact2"
      command.CommandType = CommandType.StoredProcedure
      command.ExecuteNonQuery()
    Catch ex As Exception
      Exception = ex
    Finally
      Try
        cn.Close()
      Catch ex As Exception
      End Try
    End Try
  End Sub
#End Region
End Class
