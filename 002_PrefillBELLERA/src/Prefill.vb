Imports PrefillBELLERA.BELLERA
Imports PrefillBELLERA.SAGLLP
''' <summary>
''' Exposes the class to COM under the three fixed GUIDs below. Changing any of them breaks clients
''' that were registered against the old values.
''' </summary>
<ComClass(Prefill.ClassId, Prefill.InterfaceId, Prefill.EventsId)> _
Public Class Prefill

    Public Const InterfaceId As String = "1b0076f3-c789-4ffa-bab0-b20012852a76"
    Public Const EventsId As String = "dbac00d3-93e7-4b14-8356-71ae84b32599"
    Public Const ClassId As String = "401747f9-4632-411f-9327-7bf1ef9f00db"

#Region "For BELLERA"
    ''' <summary>
    ''' One proxy instance is reused for all NCA calls made by this object.
    ''' </summary>
    Private objPrefillServiceService As New NCAPrefillService()

    ''' <summary>
    ''' Holds the most recent NCA response. Every company and director getter reads from it, so
    ''' their values reflect whichever of setCIN or setDIN ran last.
    ''' </summary>
    Private objncaPrefillResponseDTO As New ncaPrefillResponseDTO

    ''' <summary>
    ''' The request object is reused across calls, so fields set by an earlier call stay set. For
    ''' example, cin is still filled in when setDIN runs afterwards.
    ''' </summary>
    Private objncaPrefillRequestDTO As New ncaPrefillRequestDTO


    ''' <summary>
    ''' Scratch fields shared by the getters and overwritten on each use.
    ''' </summary>
    Dim strData As String
    Dim strDataArr() As String

#End Region

#Region "For BELLERA-LLP"
    Private objPrefillServiceServiceLLP As New PrefillService()
    ''' <summary>
    ''' Holds the most recent LLP response, which the getLLP getters read.
    ''' </summary>
    Private objLLPresponseDTO As New prefillResponseDTO
    Private objLLPprefillProcessorDTO As New prefillProcessorDTO

#End Region

    Public Sub New()
        ' This is a process-wide setting: every HTTP request in the process sends its body without
        ' waiting for a 100-Continue reply, not only the ones made here.
        System.Net.ServicePointManager.Expect100Continue = False
    End Sub

#Region "For BELLERA"

    Public Function setCIN(ByVal strCIN As String) As Boolean

        ' Timeout is in milliseconds, so 10,000,000 ms is 10,000 seconds, roughly 2 hours 47
        ' minutes.
        objPrefillServiceService.Timeout = 10000000

        objncaPrefillRequestDTO.callID = "CIN"

        objncaPrefillRequestDTO.cin = strCIN

        objncaPrefillRequestDTO.formID = "ZM07"

        objncaPrefillRequestDTO.sid = "NCA"

        ' The call is synchronous and any exception reaches the COM caller. If it throws, the
        ' earlier response stays in place.
        objncaPrefillResponseDTO = objPrefillServiceService.getNCAPrefillDetails(objncaPrefillRequestDTO)

        ' Success is judged only by whether companyOrg1 is filled in. In Visual Basic, Nothing
        ' compared with "" is True, so a missing name also returns False.
        If objncaPrefillResponseDTO.companyOrg1 = "" Then

            setCIN = False

        Else

            setCIN = True

        End If

    End Function

    Public Function setDIN(ByVal strDIN As String) As Boolean

        objPrefillServiceService.Timeout = 10000000

        objncaPrefillRequestDTO.callID = "DIN"

        objncaPrefillRequestDTO.din = strDIN

        objncaPrefillRequestDTO.formID = "ZD12"

        objncaPrefillRequestDTO.sid = "NCA"

        objncaPrefillResponseDTO = objPrefillServiceService.getNCAPrefillDetails(objncaPrefillRequestDTO)

        ' A director lookup counts as found only when personName is non-empty. Nothing also counts
        ' as empty.
        If objncaPrefillResponseDTO.personName = "" Then

            setDIN = False

        Else

            setDIN = True

        End If

    End Function

#End Region

#Region "For BELLERA-LLP"

    Public Function setLLPIN(ByVal strLLPIN As String) As Boolean

        objPrefillServiceServiceLLP.Timeout = 10000000

        ' The LLPIN travels in the bpID field of the request.
        objLLPprefillProcessorDTO.bpID = strLLPIN

        objLLPprefillProcessorDTO.callID = "LLPIN"

        objLLPprefillProcessorDTO.formID = "ZL11"

        objLLPprefillProcessorDTO.sid = "LLP"

        objLLPresponseDTO = objPrefillServiceServiceLLP.getPrifillDetails(objLLPprefillProcessorDTO)

        ' dynStringFour is the field getLLPName returns, and an empty value is treated as not
        ' found.
        If objLLPresponseDTO.dynStringFour = "" Then

            setLLPIN = False

        Else

            setLLPIN = True

        End If

    End Function

#End Region

    ''' <summary>
    ''' Like all getters, this is meaningful only after a successful setCIN.
    ''' </summary>
    Public Function getName() As String

        getName = objncaPrefillResponseDTO.companyOrg1

    End Function

    Public Function getAddress() As String

        ' The service separates address parts with "$", which are turned into line feeds here.
        getAddress = Replace(objncaPrefillResponseDTO.companyAddress, "$", vbLf)

    End Function

    Public Function getEmail() As String

        getEmail = objncaPrefillResponseDTO.email

    End Function

    Public Function getPhone() As String

        ' Always returns an empty string, because this response is not read for a phone number.
        getPhone = ""

    End Function

    Public Function getPublicOrPrivate() As String

        getPublicOrPrivate = objncaPrefillResponseDTO.typeCompany

    End Function

    Public Function getROCCode() As String

        getROCCode = objncaPrefillResponseDTO.nameROC

    End Function

    Public Function getState() As String

        ' Split with limit -1 keeps every segment, and the third-from-last one is returned. For
        ' "A$B$C$D$E", UBound is 4 and index 2 gives "C". An address with fewer than three
        ' segments makes the index negative, which throws.
        strDataArr = Split(objncaPrefillResponseDTO.companyAddress, "$", -1)

        getState = strDataArr(UBound(strDataArr) - 2)

    End Function

    Public Function getCategory() As String

        ' Category codes map to fixed labels, and any unrecognised code gives "".
        strData = objncaPrefillResponseDTO.categoryCompany

        Select Case strData
            Case "CLSH"
                strData = "Company Limited by Share"

            Case "CLAG"
                strData = "Company Limited by Guarantee"

            Case "ULCM"
                strData = "Unlimited(Company)"

            Case Else
                strData = ""
        End Select

        getCategory = strData


    End Function

    Public Function getSubCategory() As String

        ' Sub-category codes are mapped the same way, with unknown codes giving "".
        strData = objncaPrefillResponseDTO.subCatCompany

        Select Case strData
            Case "UGCM"
                strData = "Union Government Company"

            Case "STGM"
                strData = "State Government Company"

            Case "NGOV"
                strData = "Indian Non-Government Company"

            Case "SUFR"
                strData = "Subsidiary or Foreign Company"

            Case "GACM"
                strData = "Guarantee and Association Company"

            Case Else
                strData = ""
        End Select

        getSubCategory = strData

    End Function

    Public Function getIncDate() As String

        getIncDate = CStr(objncaPrefillResponseDTO.crDat)

    End Function

#Region "For DSC"

    ''' <summary>
    ''' The director getters read the same response object, so they are valid after a successful
    ''' setDIN.
    ''' </summary>
    Public Function getDName() As String

        getDName = objncaPrefillResponseDTO.personName

    End Function

    Public Function getDFathName() As String

        getDFathName = objncaPrefillResponseDTO.namePerson

    End Function

    Public Function getDdob() As String

        getDdob = CStr(objncaPrefillResponseDTO.dateOfBirth)

    End Function

    Public Function getDInTaxPAN() As String

        getDInTaxPAN = objncaPrefillResponseDTO.pan

    End Function

    Public Function getDNationality() As String

        getDNationality = objncaPrefillResponseDTO.nationality

    End Function

    Public Function getDPassportNo() As String

        getDPassportNo = objncaPrefillResponseDTO.passport

    End Function

    Public Function getDVoterIdCardNo() As String

        getDVoterIdCardNo = objncaPrefillResponseDTO.voteridCrd

    End Function

    Public Function getDAddress() As String

        ' Reads companyAddress, the same field getAddress uses, and turns "$" into line feeds.
        getDAddress = Replace(objncaPrefillResponseDTO.companyAddress, "$", vbLf)

    End Function

    Public Function getDFName() As String

        getDFName = objncaPrefillResponseDTO.firstName

    End Function

    Public Function getDMName() As String

        getDMName = objncaPrefillResponseDTO.middleName

    End Function

    Public Function getDLName() As String

        getDLName = objncaPrefillResponseDTO.nameL

    End Function

    Public Function getDEMail() As String

        getDEMail = objncaPrefillResponseDTO.email

    End Function


    Public Function getDGender() As String

        getDGender = objncaPrefillResponseDTO.rbGender

    End Function

#End Region


#Region "For BELLERA-LLP"

    ''' <summary>
    ''' The LLP getters read only the response stored by setLLPIN.
    ''' </summary>
    Public Function getLLPName() As String

        getLLPName = objLLPresponseDTO.dynStringFour

    End Function

    Public Function getLLPAddress() As String

        getLLPAddress = Replace(objLLPresponseDTO.llpAddress, "$", vbLf)

    End Function

    Public Function getLLPEmail() As String

        getLLPEmail = objLLPresponseDTO.addEmail

    End Function

    Public Function getLLPState() As String

        ' Uses the same third-from-last segment rule as getState, so it throws when the address
        ' has fewer than three segments.
        strDataArr = Split(objLLPresponseDTO.llpAddress, "$", -1)

        getLLPState = strDataArr(UBound(strDataArr) - 2)

    End Function

    Public Function getLLPIncDate() As String

        getLLPIncDate = CStr(objLLPresponseDTO.dateOne)

    End Function

    Public Function getLLPBusAct() As String

        getLLPBusAct = objLLPresponseDTO.propBusAct

    End Function

#End Region



End Class
