Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' Handlers for the asynchronous dataset call must match this signature; the result arrives
''' through e rather than a return value.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1085.0")>  _
Public Delegate Sub RestituisciDatasetCompletedEventHandler(ByVal sender As Object, ByVal e As RestituisciDatasetCompletedEventArgs)

''' <summary>
''' Same shape for the licence check.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1085.0")>  _
Public Delegate Sub VerificaLicenzaCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaLicenzaCompletedEventArgs)

''' <summary>
''' Same shape for publishing the customer identifier.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1085.0")>  _
Public Delegate Sub PubblicaGUIDClienteCompletedEventHandler(ByVal sender As Object, ByVal e As PubblicaGUIDClienteCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1085.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="ServizioAttivazioniSoap", [Namespace]:="http://tempuri.org/")>  _
Partial Public Class ServizioAttivazioni
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    ''' <summary>
    ''' Created on the first RestituisciDatasetAsync call and reused by every later call on this
    ''' instance, so all pending dataset calls share one completion callback and are told apart only
    ''' by their userState.
    ''' </summary>
    Private RestituisciDatasetOperationCompleted As System.Threading.SendOrPostCallback

    ''' <summary>
    ''' Same lazily created, shared callback for licence checks.
    ''' </summary>
    Private VerificaLicenzaOperationCompleted As System.Threading.SendOrPostCallback

    ''' <summary>
    ''' Same lazily created, shared callback for publishing the customer identifier.
    ''' </summary>
    Private PubblicaGUIDClienteOperationCompleted As System.Threading.SendOrPostCallback

    '''<remarks>The service address is Url, which the caller sets from its settings.</remarks>
    Public Sub New()
        ' Nothing else is configured here, so Url, timeout and credentials keep the base class
        ' values until the caller assigns them, and that must happen before the first call.
        MyBase.New
    End Sub

    '''<remarks/>
    Public Event RestituisciDatasetCompleted As RestituisciDatasetCompletedEventHandler

    '''<remarks/>
    Public Event VerificaLicenzaCompleted As VerificaLicenzaCompletedEventHandler

    '''<remarks/>
    Public Event PubblicaGUIDClienteCompleted As PubblicaGUIDClienteCompletedEventHandler

    '''<remarks/>
    <SoapDocumentMethodAttribute("http://tempuri.org/RestituisciDataset", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>  _
    Public Function RestituisciDataset(ByVal GUIDCliente As String) As System.Data.DataSet
        ' Invoke blocks until the reply arrives. It serialises the argument array in order into
        ' the wrapped request that the attribute above describes, and it throws when the transport
        ' fails or the service returns a SOAP fault. The single return value comes back at index
        ' 0.
        Dim results() As Object = Me.Invoke("RestituisciDataset", New Object() {GUIDCliente})
        ' If the reply carries no dataset, results(0) is Nothing and the caller receives Nothing
        ' rather than an exception.
        Return CType(results(0),System.Data.DataSet)
    End Function

    '''<remarks/>
    Public Overloads Sub RestituisciDatasetAsync(ByVal GUIDCliente As String)
        ' Passing Nothing as userState leaves handlers unable to tell this call apart from others
        ' started the same way.
        Me.RestituisciDatasetAsync(GUIDCliente, Nothing)
    End Sub

    '''<remarks/>
    Public Overloads Sub RestituisciDatasetAsync(ByVal GUIDCliente As String, ByVal userState As Object)
        ' The delegate is built only once; later calls skip this branch and reuse the stored
        ' callback.
        If (Me.RestituisciDatasetOperationCompleted Is Nothing) Then
            Me.RestituisciDatasetOperationCompleted = AddressOf Me.OnRestituisciDatasetOperationCompleted
        End If
        ' Returns at once. When the reply or failure arrives, the base class posts the callback
        ' through the synchronization context captured when the call started, so handlers usually
        ' run on the caller's thread, such as a UI thread.
        Me.InvokeAsync("RestituisciDataset", New Object() {GUIDCliente}, Me.RestituisciDatasetOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Runs once per completed RestituisciDatasetAsync call and turns the untyped completion data
    ''' into the typed event.
    ''' </summary>
    Private Sub OnRestituisciDatasetOperationCompleted(ByVal arg As Object)
        ' RestituisciDatasetCompletedEvent is the hidden field that Visual Basic creates for the
        ' event. When no handler is attached, the result and any error are discarded without being
        ' raised anywhere.
        If (Not (Me.RestituisciDatasetCompletedEvent) Is Nothing) Then
            ' The base class always passes an InvokeCompletedEventArgs, so this cast holds for
            ' callbacks started by InvokeAsync.
            Dim invokeArgs As InvokeCompletedEventArgs = CType(arg,InvokeCompletedEventArgs)
            ' Error, Cancelled and UserState are copied unchanged; only the result array is kept
            ' for the typed Result property to unpack.
            RaiseEvent RestituisciDatasetCompleted(Me, New RestituisciDatasetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    '''<remarks/>
    <SoapDocumentMethodAttribute("http://tempuri.org/VerificaLicenza", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>  _
    Public Function VerificaLicenza(ByVal GUIDCliente As String) As Boolean
        ' Like the dataset call, this blocks, and a SOAP fault surfaces as an exception instead of
        ' a False result.
        Dim results() As Object = Me.Invoke("VerificaLicenza", New Object() {GUIDCliente})
        ' Under Option Strict Off, an empty results(0) converts to False, so a reply without a
        ' value reads the same as a failed licence check.
        Return CType(results(0),Boolean)
    End Function

    '''<remarks/>
    Public Overloads Sub VerificaLicenzaAsync(ByVal GUIDCliente As String)
        Me.VerificaLicenzaAsync(GUIDCliente, Nothing)
    End Sub

    '''<remarks/>
    Public Overloads Sub VerificaLicenzaAsync(ByVal GUIDCliente As String, ByVal userState As Object)
        ' Lazily binds the shared licence callback, as the dataset call does.
        If (Me.VerificaLicenzaOperationCompleted Is Nothing) Then
            Me.VerificaLicenzaOperationCompleted = AddressOf Me.OnVerificaLicenzaOperationCompleted
        End If
        Me.InvokeAsync("VerificaLicenza", New Object() {GUIDCliente}, Me.VerificaLicenzaOperationCompleted, userState)
    End Sub

    Private Sub OnVerificaLicenzaOperationCompleted(ByVal arg As Object)
        ' No attached handler means the licence outcome is dropped.
        If (Not (Me.VerificaLicenzaCompletedEvent) Is Nothing) Then
            Dim invokeArgs As InvokeCompletedEventArgs = CType(arg,InvokeCompletedEventArgs)
            RaiseEvent VerificaLicenzaCompleted(Me, New VerificaLicenzaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    '''<remarks/>
    <SoapDocumentMethodAttribute("http://tempuri.org/PubblicaGUIDCliente", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>  _
    Public Function PubblicaGUIDCliente(ByVal GUIDCliente As String) As Boolean
        ' Blocks until the service answers whether the identifier was published.
        Dim results() As Object = Me.Invoke("PubblicaGUIDCliente", New Object() {GUIDCliente})
        ' An empty results(0) again converts to False.
        Return CType(results(0),Boolean)
    End Function

    '''<remarks/>
    Public Overloads Sub PubblicaGUIDClienteAsync(ByVal GUIDCliente As String)
        Me.PubblicaGUIDClienteAsync(GUIDCliente, Nothing)
    End Sub

    '''<remarks/>
    Public Overloads Sub PubblicaGUIDClienteAsync(ByVal GUIDCliente As String, ByVal userState As Object)
        ' Lazily binds the shared publishing callback.
        If (Me.PubblicaGUIDClienteOperationCompleted Is Nothing) Then
            Me.PubblicaGUIDClienteOperationCompleted = AddressOf Me.OnPubblicaGUIDClienteOperationCompleted
        End If
        Me.InvokeAsync("PubblicaGUIDCliente", New Object() {GUIDCliente}, Me.PubblicaGUIDClienteOperationCompleted, userState)
    End Sub

    Private Sub OnPubblicaGUIDClienteOperationCompleted(ByVal arg As Object)
        ' No attached handler means the publishing outcome is dropped.
        If (Not (Me.PubblicaGUIDClienteCompletedEvent) Is Nothing) Then
            Dim invokeArgs As InvokeCompletedEventArgs = CType(arg,InvokeCompletedEventArgs)
            RaiseEvent PubblicaGUIDClienteCompleted(Me, New PubblicaGUIDClienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1085.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class RestituisciDatasetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Holds the raw reply values; only index 0 is read.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        ' The array is stored without being read, so a failed or cancelled call does not raise an
        ' error until Result is accessed.
        Me.results = results
    End Sub

    '''<remarks/>
    Public ReadOnly Property Result() As System.Data.DataSet
        Get
            ' This throws when the call failed (wrapping Error) or was cancelled, so handlers
            ' should check Error and Cancelled before reading Result.
            Me.RaiseExceptionIfNecessary
            ' The result can be Nothing if the service sent no dataset.
            Return CType(Me.results(0),System.Data.DataSet)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1085.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class VerificaLicenzaCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            ' It throws on error or cancellation before the conversion runs.
            Me.RaiseExceptionIfNecessary
            ' An empty value converts to False.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1085.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class PubblicaGUIDClienteCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            ' It throws on error or cancellation before the conversion runs.
            Me.RaiseExceptionIfNecessary
            ' An empty value converts to False, the same as an explicit failure.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class
