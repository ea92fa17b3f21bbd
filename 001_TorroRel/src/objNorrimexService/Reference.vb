' Client-side SOAP proxy for a bar-code ordering web service. Each of the five remote operations
' has a blocking method that calls Invoke and casts the first element of the returned object
' array. Each also has a pair of Async overloads that call InvokeAsync and report back through a
' matching Completed event. The endpoint URL comes from application settings when the proxy is
' built, and a private flag records whether the caller chose UseDefaultCredentials, so moving the
' URL from a localhost endpoint to another host can drop credentials that were switched on
' automatically. Each async completion passes through a private callback that wraps the library's
' InvokeCompletedEventArgs in a typed event-args class, whose Result property rethrows any error
' before returning the value.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace objNorrimexService
    
    ''' <summary>
    ''' The binding attribute ties the SOAP actions below to the BarCodeServiceSoap binding, and
    ''' SoapHttpClientProtocol supplies Invoke, InvokeAsync, CancelAsync, Url and the credential
    ''' handling that every member here builds on.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="BarCodeServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class BarCodeService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for UserOrderKeyValidAsync, created on the first async call and then
        ''' reused; the four OperationCompleted fields that follow work the same way for their own
        ''' operations.
        ''' </summary>
        Private UserOrderKeyValidOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UserOrderKeyByNameAndPassOperationCompleted As System.Threading.SendOrPostCallback
        
        Private NewOrderCodeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private NewOrderItemOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AddressForFinishedOrderOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once a decision about UseDefaultCredentials counts as made, either by the caller or
        ''' by the constructor for a non-local URL; while False, the Url setter may switch default
        ''' credentials off again.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' The settings value stays the endpoint until a caller assigns Url, and the assignment
            ' goes through the shadowed setter below rather than straight to the base property.
            Me.Url = My.MySettings.Default.TorroRel_objNorrimexService_BarCodeService
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that changing the endpoint can also reverse credentials that
        ''' were switched on only because the old endpoint was local.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current URL is local, nobody set
                ' UseDefaultCredentials explicitly, and the new URL is not local. For example, a
                ' proxy built with localhost:8080 and then pointed at a remote host goes back to
                ' UseDefaultCredentials = False. If the caller had assigned UseDefaultCredentials
                ' first, the flag would be True and that setting would be kept.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly, so the explicit flag stays False.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The check above reads MyBase.Url before this assignment, so it compares the old
                ' endpoint with the new one.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property only so that it can record that the caller made an explicit
        ''' choice.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Nothing resets this flag to False after construction, so later Url changes keep
                ' the caller's credential choice.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event UserOrderKeyValidCompleted As UserOrderKeyValidCompletedEventHandler
        
        '''<remarks/>
        Public Event UserOrderKeyByNameAndPassCompleted As UserOrderKeyByNameAndPassCompletedEventHandler
        
        '''<remarks/>
        Public Event NewOrderCodeCompleted As NewOrderCodeCompletedEventHandler
        
        '''<remarks/>
        Public Event NewOrderItemCompleted As NewOrderItemCompletedEventHandler
        
        '''<remarks/>
        Public Event AddressForFinishedOrderCompleted As AddressForFinishedOrderCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UserOrderKeyValid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserOrderKeyValid(ByVal OrderKey As String) As Boolean
            ' Invoke blocks until the reply arrives and sends OrderKey as the only parameter of
            ' the wrapped request; a fault from the service surfaces as a thrown exception, not as
            ' a return value.
            Dim results() As Object = Me.Invoke("UserOrderKeyValid", New Object() {OrderKey})
            ' The first element of the response array is the return value; CType turns a Nothing
            ' element into False.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UserOrderKeyValidAsync(ByVal OrderKey As String)
            ' Forwards with Nothing as userState, so the completion event carries no caller state.
            Me.UserOrderKeyValidAsync(OrderKey, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UserOrderKeyValidAsync(ByVal OrderKey As String, ByVal userState As Object)
            ' Creates the callback delegate only once; later calls reuse the instance stored in
            ' the field.
            If (Me.UserOrderKeyValidOperationCompleted Is Nothing) Then
                Me.UserOrderKeyValidOperationCompleted = AddressOf Me.OnUserOrderKeyValidOperationCompleted
            End If
            ' userState is passed through to the completion event and is the key CancelAsync uses
            ' to find this pending call.
            Me.InvokeAsync("UserOrderKeyValid", New Object() {OrderKey}, Me.UserOrderKeyValidOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserOrderKeyValidOperationCompleted(ByVal arg As Object)
            ' UserOrderKeyValidCompletedEvent is the backing field Visual Basic creates for the
            ' event; when no handler is attached, the result is dropped without being unpacked.
            If (Not (Me.UserOrderKeyValidCompletedEvent) Is Nothing) Then
                ' InvokeAsync hands the callback its InvokeCompletedEventArgs as Object, so this
                ' cast recovers the results, error, cancellation flag and user state.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Errors and cancellation are not thrown here; they are stored, and reading Result
                ' in the handler raises them.
                RaiseEvent UserOrderKeyValidCompleted(Me, New UserOrderKeyValidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UserOrderKeyByNameAndPass", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserOrderKeyByNameAndPass(ByVal EncryptedVar As String) As String
            ' Same blocking pattern as UserOrderKeyValid, with the string sent as EncryptedVar; a
            ' Nothing first element comes back as Nothing.
            Dim results() As Object = Me.Invoke("UserOrderKeyByNameAndPass", New Object() {EncryptedVar})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UserOrderKeyByNameAndPassAsync(ByVal EncryptedVar As String)
            Me.UserOrderKeyByNameAndPassAsync(EncryptedVar, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UserOrderKeyByNameAndPassAsync(ByVal EncryptedVar As String, ByVal userState As Object)
            If (Me.UserOrderKeyByNameAndPassOperationCompleted Is Nothing) Then
                Me.UserOrderKeyByNameAndPassOperationCompleted = AddressOf Me.OnUserOrderKeyByNameAndPassOperationCompleted
            End If
            Me.InvokeAsync("UserOrderKeyByNameAndPass", New Object() {EncryptedVar}, Me.UserOrderKeyByNameAndPassOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserOrderKeyByNameAndPassOperationCompleted(ByVal arg As Object)
            ' Skips unpacking when no handler is attached, as the other completion callbacks do.
            If (Not (Me.UserOrderKeyByNameAndPassCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UserOrderKeyByNameAndPassCompleted(Me, New UserOrderKeyByNameAndPassCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/NewOrderCode", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function NewOrderCode(ByVal OrderKey As String) As String
            ' The returned string is whatever the service placed first in its response; this proxy
            ' neither checks nor changes it.
            Dim results() As Object = Me.Invoke("NewOrderCode", New Object() {OrderKey})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub NewOrderCodeAsync(ByVal OrderKey As String)
            Me.NewOrderCodeAsync(OrderKey, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub NewOrderCodeAsync(ByVal OrderKey As String, ByVal userState As Object)
            If (Me.NewOrderCodeOperationCompleted Is Nothing) Then
                Me.NewOrderCodeOperationCompleted = AddressOf Me.OnNewOrderCodeOperationCompleted
            End If
            Me.InvokeAsync("NewOrderCode", New Object() {OrderKey}, Me.NewOrderCodeOperationCompleted, userState)
        End Sub
        
        Private Sub OnNewOrderCodeOperationCompleted(ByVal arg As Object)
            If (Not (Me.NewOrderCodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent NewOrderCodeCompleted(Me, New NewOrderCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/NewOrderItem", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function NewOrderItem(ByVal OrderKey As String, ByVal OrderCode As String, ByVal BarCode As String, ByVal Quantity As Integer) As String
            ' The four values are sent in this order, matching the parameter names of the wrapped
            ' request, and Quantity is serialized as an integer.
            Dim results() As Object = Me.Invoke("NewOrderItem", New Object() {OrderKey, OrderCode, BarCode, Quantity})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub NewOrderItemAsync(ByVal OrderKey As String, ByVal OrderCode As String, ByVal BarCode As String, ByVal Quantity As Integer)
            Me.NewOrderItemAsync(OrderKey, OrderCode, BarCode, Quantity, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub NewOrderItemAsync(ByVal OrderKey As String, ByVal OrderCode As String, ByVal BarCode As String, ByVal Quantity As Integer, ByVal userState As Object)
            If (Me.NewOrderItemOperationCompleted Is Nothing) Then
                Me.NewOrderItemOperationCompleted = AddressOf Me.OnNewOrderItemOperationCompleted
            End If
            ' The argument array lists the values in the same order as the synchronous version,
            ' because InvokeAsync maps them onto the request parameters by position.
            Me.InvokeAsync("NewOrderItem", New Object() {OrderKey, OrderCode, BarCode, Quantity}, Me.NewOrderItemOperationCompleted, userState)
        End Sub
        
        Private Sub OnNewOrderItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.NewOrderItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed arguments keep the raw results array, so the string reply is read only
                ' when the handler asks for Result.
                RaiseEvent NewOrderItemCompleted(Me, New NewOrderItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddressForFinishedOrder", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddressForFinishedOrder(ByVal EncryptedOrderCode As String) As String
            ' The proxy sends EncryptedOrderCode unchanged; nothing in this class encrypts or
            ' decodes it.
            Dim results() As Object = Me.Invoke("AddressForFinishedOrder", New Object() {EncryptedOrderCode})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AddressForFinishedOrderAsync(ByVal EncryptedOrderCode As String)
            Me.AddressForFinishedOrderAsync(EncryptedOrderCode, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AddressForFinishedOrderAsync(ByVal EncryptedOrderCode As String, ByVal userState As Object)
            If (Me.AddressForFinishedOrderOperationCompleted Is Nothing) Then
                Me.AddressForFinishedOrderOperationCompleted = AddressOf Me.OnAddressForFinishedOrderOperationCompleted
            End If
            ' Shares the pattern of the other async calls: the callback is cached, and userState
            ' travels to AddressForFinishedOrderCompleted.
            Me.InvokeAsync("AddressForFinishedOrder", New Object() {EncryptedOrderCode}, Me.AddressForFinishedOrderOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddressForFinishedOrderOperationCompleted(ByVal arg As Object)
            ' Does nothing unless a handler is attached to AddressForFinishedOrderCompleted.
            If (Not (Me.AddressForFinishedOrderCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddressForFinishedOrderCompleted(Me, New AddressForFinishedOrderCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Only forwards to the base method. Passing the userState that was given to one of the
            ' Async overloads cancels that pending call, and its completion event then reports
            ' Cancelled.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing and the String.Empty instance count as not local without a Uri being built;
            ' any other text that is not an absolute URI makes the Uri constructor below throw.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserOrderKeyValidCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the response array exactly as the completion callback received it; only element 0
        ''' is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly, such as the proxy's completion callbacks, can
        ''' build these arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws before any value is read if the call failed or was cancelled, so a
                ' handler that wants to avoid the exception must check Error and Cancelled first.
                Me.RaiseExceptionIfNecessary
                ' After a successful call, the first element holds the service's Boolean reply; a
                ' Nothing element reads as False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserOrderKeyByNameAndPassCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same role as in UserOrderKeyValidCompletedEventArgs: the raw response, of which only the
        ''' first element matters.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Rethrows the stored error, or reports cancellation, before the string reply is
                ' exposed.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class NewOrderCodeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array that the completion callback passed in; the string is only extracted
            ' when Result is read.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Guards Result the same way as the other event-args classes, so a failed
                ' NewOrderCodeAsync call cannot yield a value.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class NewOrderItemCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Failed or cancelled NewOrderItemAsync calls throw here rather than returning
                ' Nothing.
                Me.RaiseExceptionIfNecessary
                ' The reply string is element 0 of the response; a Nothing element is returned as
                ' Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AddressForFinishedOrderCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor used only by OnAddressForFinishedOrderOperationCompleted in this
        ''' file; error, cancellation and user state go to the base class.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws for a failed or cancelled AddressForFinishedOrderAsync call before any
                ' reply is read.
                Me.RaiseExceptionIfNecessary
                ' Returns the first response element as a String, or Nothing when that element is
                ' Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub UserOrderKeyValidCompletedEventHandler(ByVal sender As Object, ByVal e As UserOrderKeyValidCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub UserOrderKeyByNameAndPassCompletedEventHandler(ByVal sender As Object, ByVal e As UserOrderKeyByNameAndPassCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub NewOrderCodeCompletedEventHandler(ByVal sender As Object, ByVal e As NewOrderCodeCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub NewOrderItemCompletedEventHandler(ByVal sender As Object, ByVal e As NewOrderItemCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub AddressForFinishedOrderCompletedEventHandler(ByVal sender As Object, ByVal e As AddressForFinishedOrderCompletedEventArgs)
    
End Namespace
