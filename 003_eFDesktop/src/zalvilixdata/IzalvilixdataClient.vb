' Client proxy that forwards calls to a remote Izalvilixdata service through the channel held by
' System.ServiceModel.ClientBase. Each constructor only chooses how the endpoint is configured.
' Each method passes its string argument straight to the matching operation on MyBase.Channel and
' returns its result unchanged.
Option Strict On
Option Explicit On


Namespace zalvilixdata
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Public Class IzalvilixdataClient
        Inherits System.ServiceModel.ClientBase(Of eFDesktop.zalvilixdata.Izalvilixdata)
        Implements eFDesktop.zalvilixdata.Izalvilixdata
        
        ''' <summary>
        ''' Uses the contract's default endpoint from application configuration. It fails when none,
        ''' or more than one, is configured.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' remoteAddress replaces the address of the named endpoint configuration and keeps its
        ''' binding.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the endpoint entirely from code, without reading application configuration.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        Public Function method1(ByVal parmeter As String) As String Implements eFDesktop.zalvilixdata.Izalvilixdata.method1
            Return MyBase.Channel.method1(parmeter)
        End Function
        
        ''' <summary>
        ''' Returns the channel's task as it is, without awaiting it.
        ''' </summary>
        Public Function method1Async(ByVal parmeter As String) As System.Threading.Tasks.Task(Of String) Implements eFDesktop.zalvilixdata.Izalvilixdata.method1Async
            Return MyBase.Channel.method1Async(parmeter)
        End Function
        
        Public Function method2(ByVal parameter As String) As String Implements eFDesktop.zalvilixdata.Izalvilixdata.method2
            Return MyBase.Channel.method2(parameter)
        End Function
        
        Public Function method2Async(ByVal parameter As String) As System.Threading.Tasks.Task(Of String) Implements eFDesktop.zalvilixdata.Izalvilixdata.method2Async
            Return MyBase.Channel.method2Async(parameter)
        End Function
    End Class
End Namespace
