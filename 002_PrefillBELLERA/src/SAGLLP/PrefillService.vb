Option Strict On
Option Explicit On

Imports System.Xml.Schema
Imports System.Xml.Serialization

Namespace SAGLLP

    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Web.Services.WebServiceBindingAttribute(Name:="PrefillServicePortBinding", [Namespace]:="http://prifill.org/wsdl")> _
    Public Class PrefillService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        '''<remarks/>
        Public Sub New()
            ' The base SOAP client protocol is set up before Url is assigned.
            MyBase.New()
            ' The endpoint is read from application settings once, at construction. The tests
            ' overwrite this setting before they build any service, so a proxy created before such
            ' a change keeps the old address.
            Me.Url = Global.PrefillBELLERA.My.MySettings.Default.PrefillBELLERA_SAGLLP_PrefillService
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://prifill.org/wsdl", ResponseNamespace:="http://prifill.org/wsdl", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function getPrifillDetails(<XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> ByVal PrefillProcessorDTO As prefillProcessorDTO) As <XmlElementAttribute("return", Form:=XmlSchemaForm.Unqualified)> prefillResponseDTO
            Dim results() As Object = Me.Invoke("getPrifillDetails", New Object() {PrefillProcessorDTO})
            Return CType(results(0), prefillResponseDTO)
        End Function
    End Class

    '''<remarks/>
    <XmlTypeAttribute([Namespace]:="http://prifill.org/wsdl")> _
    Public Class prefillProcessorDTO
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public bpID As String
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public callID As String
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public formID As String
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public sid As String
    End Class

    '''<remarks/>
    <XmlTypeAttribute([Namespace]:="http://prifill.org/wsdl")> _
    Public Class prefillResponseDTO
        ''' <summary>
        ''' The test data shows what these fields carry. dynStringFour holds the LLP name,
        ''' llpAddress holds $-separated address parts, and dateOne holds the incorporation date.
        ''' </summary>
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public addEmail As String
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public dateOne As Date
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public dynStringFour As String
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public llpAddress As String
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public propBusAct As String
    End Class

End Namespace
