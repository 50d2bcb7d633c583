''' <summary>
''' Typed wrapper over the embedded eF7045.rpt, created by CachedeF7045. The report's layout is not part of
''' this project, so it declares no section or parameter accessors.
''' </summary>
Public Class eF7045
    Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Property ResourceName() As String
        Get
            Return "eF7045.rpt"
        End Get
        Set(ByVal value As String)
            ' Do nothing
        End Set
    End Property

    Public Overrides Property NewGenerator As Boolean
        Get
            Return True
        End Get
        Set(value As Boolean)
            ' Do nothing
        End Set
    End Property

    Public Overrides Property FullResourceName() As String
        Get
            Return "eFAACTNavigator.eF7045.rpt"
        End Get
        Set(value As String)
            ' Do nothing
        End Set
    End Property

End Class
