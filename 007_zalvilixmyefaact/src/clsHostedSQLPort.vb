''' <summary>
''' Holds one port, as text, together with the company ID it belongs to. Both default to empty
''' strings, and clsHostedSQLPorts fills them from database rows.
''' </summary>
Public Class clsHostedSQLPort

  Private proPort As String = String.Empty
  Property Port() As String
    Get
      Return proPort
    End Get
    Set(ByVal value As String)
      proPort = value
    End Set
  End Property

  Private proCompanyID As String = String.Empty
  Property CompanyID() As String
    Get
      Return proCompanyID
    End Get
    Set(ByVal value As String)
      proCompanyID = value
    End Set
  End Property

End Class
