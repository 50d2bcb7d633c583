Namespace zalvilix.web.package
''' <summary>
''' A parameter of a request package: a name, its SQL type and its value as text, in the shape and
''' wire text of zalvilix.sql.Parm.
''' </summary>
<Serializable>
Public Class parm
    Inherits Global.zalvilix.sql.Parm

    Public Sub New()
    End Sub

    Public Sub New(Name As String, DataType As SqlDbType, Value As String)
        MyBase.New(Name, DataType, Value)
    End Sub
End Class

''' <summary>
''' The parameters of a request package; ToString/FromString are zalvilix.sql.Parms'.
''' </summary>
<Serializable>
Public Class parms
    Inherits Global.zalvilix.sql.Parms
End Class
End Namespace
