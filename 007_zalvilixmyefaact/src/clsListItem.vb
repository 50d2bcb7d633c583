''' <summary>
''' Pairs display text with a separate value string, and both are empty by default. ToString returns
''' only the text, so anything that shows items through ToString displays the text while the value
''' stays hidden.
''' </summary>
Public Class clsListItem
  Private proText As String = String.Empty
  Private proValue As String = String.Empty

  Public Sub New()

  End Sub

  Public Sub New(ByVal Text As String, ByVal Value As String)
    proText = Text
    proValue = Value
  End Sub

  Property Text() As String
    Get
      Return proText
    End Get
    Set(ByVal Value As String)
      proText = Value
    End Set
  End Property

  Property Value() As String
    Get
      Return proValue
    End Get
    Set(ByVal Value As String)
      proValue = Value
    End Set
  End Property

  Public Overrides Function ToString() As String
    Return proText
  End Function

End Class
