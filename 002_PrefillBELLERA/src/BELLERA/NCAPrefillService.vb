Option Strict On
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace BELLERA
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="NCAPrefillServicePortBinding", [Namespace]:="http://ncaprifill.org/wsdl")>  _
    Public Class NCAPrefillService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Holds the completion callback for the asynchronous getNCAPrefillDetails call. It is
        ''' created the first time that call is made and reused for every later one.
        ''' </summary>
        Private getNCAPrefillDetailsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Holds the completion callback for the asynchronous getNCAStampDutyPrefillDetails call,
        ''' created and reused the same way.
        ''' </summary>
        Private getNCAStampDutyPrefillDetailsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Tells the Url setter whether UseDefaultCredentials has been chosen deliberately. While
        ''' it is False, the setter may switch default credentials off again when the URL moves away
        ''' from a local endpoint.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' The endpoint comes from application settings, so it can be changed without
            ' rebuilding.
            Me.Url = Global.PrefillBELLERA.My.MySettings.Default.PrefillBELLERA_BELLERA_PrefillServiceService
            ' A local endpoint gets default credentials, but they are marked as not explicitly
            ' chosen so a later move to a remote URL can undo them. Any other endpoint is marked
            ' explicit, so the Url setter never touches the credentials afterwards.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' The setter compares the current base URL with the new value. Default credentials are
        ''' cleared only when moving from a local endpoint to a non-local one, and only if nobody
        ''' set them explicitly. For example, going from localhost on port 8080 to a remote host
        ''' turns UseDefaultCredentials off.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment through this property marks the choice as explicit, which stops the Url
        ''' setter from resetting it later.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event getNCAPrefillDetailsCompleted As getNCAPrefillDetailsCompletedEventHandler
        
        '''<remarks/>
        Public Event getNCAStampDutyPrefillDetailsCompleted As getNCAStampDutyPrefillDetailsCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://ncaprifill.org/wsdl", ResponseNamespace:="http://ncaprifill.org/wsdl", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getNCAPrefillDetails(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal NCAPrefillProcessorDTO As ncaPrefillRequestDTO) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ncaPrefillResponseDTO
            ' Invoke sends the SOAP request and blocks until the reply arrives. The wrapped
            ' "return" element comes back as the first element of the results array, and SOAP
            ' faults or transport errors surface as exceptions.
            Dim results() As Object = Me.Invoke("getNCAPrefillDetails", New Object() {NCAPrefillProcessorDTO})
            Return CType(results(0),ncaPrefillResponseDTO)
        End Function
        
        '''<remarks/>
        Public Overloads Sub getNCAPrefillDetailsAsync(ByVal NCAPrefillProcessorDTO As ncaPrefillRequestDTO)
            Me.getNCAPrefillDetailsAsync(NCAPrefillProcessorDTO, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getNCAPrefillDetailsAsync(ByVal NCAPrefillProcessorDTO As ncaPrefillRequestDTO, ByVal userState As Object)
            ' The delegate is built only once and shared by all asynchronous calls on this proxy.
            If (Me.getNCAPrefillDetailsOperationCompleted Is Nothing) Then
                Me.getNCAPrefillDetailsOperationCompleted = AddressOf Me.OngetNCAPrefillDetailsOperationCompleted
            End If
            ' InvokeAsync returns at once. When the call finishes, the base class passes an
            ' InvokeCompletedEventArgs to the callback, and userState lets the caller tell
            ' overlapping calls apart.
            Me.InvokeAsync("getNCAPrefillDetails", New Object() {NCAPrefillProcessorDTO}, Me.getNCAPrefillDetailsOperationCompleted, userState)
        End Sub
        
        Private Sub OngetNCAPrefillDetailsOperationCompleted(ByVal arg As Object)
            ' The event's hidden delegate field is Nothing when no handler is attached. In that
            ' case no event args are built and the result is dropped.
            If (Not (Me.getNCAPrefillDetailsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are passed on as they are, so handlers must check them
                ' before reading the result.
                RaiseEvent getNCAPrefillDetailsCompleted(Me, New getNCAPrefillDetailsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://ncaprifill.org/wsdl", ResponseNamespace:="http://ncaprifill.org/wsdl", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getNCAStampDutyPrefillDetails(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal NCAStampDutyPrefillProcessorDTO As ncaStampDutyPrefillRequestDTO) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ncaStampDutyPrefillResponseDTO
            ' Same synchronous pattern as getNCAPrefillDetails, under a different SOAP operation
            ' name.
            Dim results() As Object = Me.Invoke("getNCAStampDutyPrefillDetails", New Object() {NCAStampDutyPrefillProcessorDTO})
            Return CType(results(0),ncaStampDutyPrefillResponseDTO)
        End Function
        
        '''<remarks/>
        Public Overloads Sub getNCAStampDutyPrefillDetailsAsync(ByVal NCAStampDutyPrefillProcessorDTO As ncaStampDutyPrefillRequestDTO)
            Me.getNCAStampDutyPrefillDetailsAsync(NCAStampDutyPrefillProcessorDTO, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getNCAStampDutyPrefillDetailsAsync(ByVal NCAStampDutyPrefillProcessorDTO As ncaStampDutyPrefillRequestDTO, ByVal userState As Object)
            If (Me.getNCAStampDutyPrefillDetailsOperationCompleted Is Nothing) Then
                Me.getNCAStampDutyPrefillDetailsOperationCompleted = AddressOf Me.OngetNCAStampDutyPrefillDetailsOperationCompleted
            End If
            Me.InvokeAsync("getNCAStampDutyPrefillDetails", New Object() {NCAStampDutyPrefillProcessorDTO}, Me.getNCAStampDutyPrefillDetailsOperationCompleted, userState)
        End Sub
        
        Private Sub OngetNCAStampDutyPrefillDetailsOperationCompleted(ByVal arg As Object)
            ' Raises the stamp-duty completion event only when at least one handler is attached.
            If (Not (Me.getNCAStampDutyPrefillDetailsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getNCAStampDutyPrefillDetailsCompleted(Me, New getNCAStampDutyPrefillDetailsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending asynchronous call that was started with the same userState
            ' object.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' An endpoint counts as local only when its host is localhost, in any letter case, and its
        ''' port is 1024 or higher. For example, localhost on port 8080 gives True, while localhost
        ''' on port 80 or a remote host gives False. A URL that System.Uri cannot parse makes the
        ''' constructor throw.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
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

End Namespace
