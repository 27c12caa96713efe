Option Strict On
Option Explicit On

Imports System.Xml.Schema
Imports System.Xml.Serialization

Namespace BELLERA

    '''<remarks/>
    <XmlTypeAttribute([Namespace]:="http://ncaprifill.org/wsdl")> _
    Public Class ncaPrefillRequestDTO
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public callID As String
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public cin As String
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public din As String
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public formID As String
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public sid As String
    End Class

    '''<remarks/>
    <XmlTypeAttribute([Namespace]:="http://ncaprifill.org/wsdl")> _
    Public Class ncaPrefillResponseDTO
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public categoryCompany As String
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public companyAddress As String
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public companyOrg1 As String
        ''' <summary>
        ''' The value is an xs:dateTime text such as 2009-04-01T00:00:00. Because the field is a
        ''' Date rather than a String, that text is parsed into a date.
        ''' </summary>
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public crDat As Date
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public dateOfBirth As Date
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public email As String
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public firstName As String
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public middleName As String
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public nameL As String
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public namePerson As String
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public nameROC As String
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public nationality As String
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public pan As String
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public passport As String
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public personName As String
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public rbGender As String
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public subCatCompany As String
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public typeCompany As String
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> Public voteridCrd As String
    End Class

    '''<remarks/>
    <XmlTypeAttribute([Namespace]:="http://ncaprifill.org/wsdl")> _
    Public Class ncaStampDutyPrefillRequestDTO
    End Class

    '''<remarks/>
    <XmlTypeAttribute([Namespace]:="http://ncaprifill.org/wsdl")> _
    Public Class ncaStampDutyPrefillResponseDTO
    End Class

    '''<remarks/>
    Public Delegate Sub getNCAPrefillDetailsCompletedEventHandler(ByVal sender As Object, ByVal e As getNCAPrefillDetailsCompletedEventArgs)

    '''<remarks/>
    Public Class getNCAPrefillDetailsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' This holds the decoded return values of the finished call. Result reads only element 0,
        ''' which is the operation's return.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' The constructor is Friend, so only code in this assembly creates these arguments. The
        ''' exception, cancelled flag and user state go to the base class, which exposes them as
        ''' Error, Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ncaPrefillResponseDTO
            Get
                ' If the call failed, this throws with Error as the inner exception. If the call
                ' was cancelled, it throws InvalidOperationException. Either way, a handler cannot
                ' read a result from a call that did not succeed.
                Me.RaiseExceptionIfNecessary()
                ' A null return cast with CType yields Nothing rather than throwing.
                Return CType(Me.results(0), ncaPrefillResponseDTO)
            End Get
        End Property
    End Class

    '''<remarks/>
    Public Delegate Sub getNCAStampDutyPrefillDetailsCompletedEventHandler(ByVal sender As Object, ByVal e As getNCAStampDutyPrefillDetailsCompletedEventArgs)

    '''<remarks/>
    Public Class getNCAStampDutyPrefillDetailsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' This mirrors the NCA prefill arguments above, but for the stamp-duty operation.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ncaStampDutyPrefillResponseDTO
            Get
                ' This follows the same rule as the other Result: a failed or cancelled call
                ' throws here instead of returning a value.
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ncaStampDutyPrefillResponseDTO)
            End Get
        End Property
    End Class

End Namespace
