' Declares the data service contract and the client proxy that calls it. The contract has two
' operations, each in a blocking form and a Task-returning form. Both forms of an operation share
' one Action, so they are the same message on the wire. The client class inherits ClientBase, and
' each method passes straight through to its Channel, which the base class creates on first
' access. Helpers creates a single instance through the endpoint-name constructor.
Option Strict On
Option Explicit On

Namespace eFAACTQBD.zalvilixdata
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="zalvilixdata.Izalvilixdata")>  _
    Public Interface Izalvilixdata
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Izalvilixdata/method1", ReplyAction:="http://tempuri.org/Izalvilixdata/method1Response")>  _
        Function method1(ByVal parmeter As String) As String
        
        ''' <summary>
        ''' This has the same Action and ReplyAction as method1, which marks it as the asynchronous
        ''' form of that operation and not a separate one.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Izalvilixdata/method1", ReplyAction:="http://tempuri.org/Izalvilixdata/method1Response")>  _
        Function method1Async(ByVal parmeter As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' This is the operation eFAACT.GetData uses. It takes a serialized request package and
        ''' returns the serialized response as text.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Izalvilixdata/method2", ReplyAction:="http://tempuri.org/Izalvilixdata/method2Response")>  _
        Function method2(ByVal parameter As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Izalvilixdata/method2", ReplyAction:="http://tempuri.org/Izalvilixdata/method2Response")>  _
        Function method2Async(ByVal parameter As String) As System.Threading.Tasks.Task(Of String)
    End Interface
    
    '''<summary>
    '''IzalvilixdataClient is simply a class that is wrapping the service interface to make 
    '''the client side proxy easier to consume.
    '''</summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class IzalvilixdataClient
        Inherits System.ServiceModel.ClientBase(Of Izalvilixdata)
        Implements Izalvilixdata
        
        ''' <summary>
        ''' Takes the endpoint for this contract from configuration. The base class requires exactly
        ''' one such endpoint.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Picks the configured endpoint by name, as Helpers does.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the endpoint in code from a binding and an address, without reading
        ''' configuration.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        Public Function method1(ByVal parmeter As String) As String Implements Izalvilixdata.method1
            Return MyBase.Channel.method1(parmeter)
        End Function
        
        Public Function method1Async(ByVal parmeter As String) As System.Threading.Tasks.Task(Of String) Implements Izalvilixdata.method1Async
            Return MyBase.Channel.method1Async(parmeter)
        End Function
        
        Public Function method2(ByVal parameter As String) As String Implements Izalvilixdata.method2
            Return MyBase.Channel.method2(parameter)
        End Function
        
        Public Function method2Async(ByVal parameter As String) As System.Threading.Tasks.Task(Of String) Implements Izalvilixdata.method2Async
            Return MyBase.Channel.method2Async(parameter)
        End Function
    End Class
End Namespace
