Imports PrefillBELLERA
Imports PrefillBELLERA.BELLERA

''' <summary>
''' Starts the prefill stand-in with the records that the tests look up, and points the two
''' service URLs at it. Under the test host, Mono's settings provider looks for the config of an
''' entry program that is not there, so the URLs are set here instead of in an App.config.
''' </summary>
Public Class PrefillServerFixture

    ''' <summary>
    ''' xUnit builds this fixture once and shares it across every test in PrefillTests, so the
    ''' server starts a single time.
    ''' </summary>
    Public Sub New()
        ' GetTempFileName creates an empty file. Save then overwrites it with the records.
        Dim data As String = Path.GetTempFileName()
        Dim records As XElement =
            <records>
                <record callID="CIN" id="C1">
                    <companyOrg1>Acme Private Limited</companyOrg1>
                    <companyAddress>1 Main Road$Pune$Maharashtra$411001$India</companyAddress>
                    <email>info@acme.example</email>
                    <typeCompany>Private</typeCompany>
                    <nameROC>RoC-Pune</nameROC>
                    <categoryCompany>CLSH</categoryCompany>
                    <subCatCompany>NGOV</subCatCompany>
                    <crDat>2009-04-01T00:00:00</crDat>
                </record>
                <record callID="DIN" id="D1">
                    <personName>Asha Rao</personName>
                    <namePerson>Ravi Rao</namePerson>
                    <dateOfBirth>1975-06-30T00:00:00</dateOfBirth>
                    <pan>ABCDE1234F</pan>
                    <nationality>Indian</nationality>
                    <passport>K1234567</passport>
                    <voteridCrd>XYZ1234567</voteridCrd>
                    <companyAddress>4 Lake View$Bengaluru$Karnataka$560041$India</companyAddress>
                    <firstName>Asha</firstName>
                    <middleName>K</middleName>
                    <nameL>Rao</nameL>
                    <email>asha@example.com</email>
                    <rbGender>Female</rbGender>
                </record>
                <record callID="LLPIN" id="L1">
                    <dynStringFour>Sample Advisors LLP</dynStringFour>
                    <llpAddress>8 Hill Street$Mumbai$Maharashtra$400053$India</llpAddress>
                    <addEmail>llp@example.com</addEmail>
                    <dateOne>2012-11-15T00:00:00</dateOne>
                    <propBusAct>Consultancy</propBusAct>
                </record>
                <record callID="CIN" id="C2"><companyOrg1>B</companyOrg1><categoryCompany>CLAG</categoryCompany><subCatCompany>UGCM</subCatCompany></record>
                <record callID="CIN" id="C3"><companyOrg1>C</companyOrg1><categoryCompany>ULCM</categoryCompany><subCatCompany>STGM</subCatCompany></record>
                <record callID="CIN" id="C4"><companyOrg1>D</companyOrg1><categoryCompany>NONE</categoryCompany><subCatCompany>SUFR</subCatCompany></record>
                <record callID="CIN" id="C5"><companyOrg1>E</companyOrg1><categoryCompany>CLSH</categoryCompany><subCatCompany>GACM</subCatCompany></record>
                <record callID="CIN" id="C6"><companyOrg1>F</companyOrg1><categoryCompany>CLSH</categoryCompany><subCatCompany>NONE</subCatCompany></record>
            </records>
        ' The file must be written before the server starts, because the server's Main loads it at
        ' once.
        records.Save(data)
        PrefillBELLERA.My.MySettings.Default("PrefillBELLERA_BELLERA_PrefillServiceService") = "http://localhost:8932/FOServicesWeb/NCAPrefillService"
        PrefillBELLERA.My.MySettings.Default("PrefillBELLERA_SAGLLP_PrefillService") = "http://localhost:8932/FOServicesWeb/PrefillService"

        ' The server's Main loops forever. A background thread stops that loop from keeping the
        ' test process alive.
        Dim server As New Threading.Thread(Sub() PrefillServer.PrefillServer.Main({data, "8932"})) With {.IsBackground = True}
        server.Start()
        ' The loop polls up to 100 times at 100 ms, about 10 seconds, until the port accepts a
        ' connection. If the port never does, the loop just ends and the service calls fail in the
        ' tests.
        For tries As Integer = 1 To 100
            Try
                ' The connection is opened and closed at once. It only proves that the listener is
                ' up.
                Using New Net.Sockets.TcpClient("localhost", 8932)
                End Using
                Exit For
            Catch ex As Net.Sockets.SocketException
                ' A refused connection raises SocketException. The loop waits and tries again.
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

End Class

''' <summary>
''' PrefillBELLERA's jobs through Prefill and NCAPrefillService, on the prefill stand-in.
''' </summary>
Public Class PrefillTests
    Implements IClassFixture(Of PrefillServerFixture)

    <Fact>
    Public Sub SetCIN_FindsTheCompanyAndHandsOutItsFields()
        Dim prefill As New Prefill()

        ' A miss comes first, which shows that the same Prefill can still load a record after a
        ' lookup that found nothing.
        Assert.False(prefill.setCIN("C404"))
        Assert.True(prefill.setCIN("C1"))
        Assert.Equal("Acme Private Limited", prefill.getName())
        ' The $ separators in companyAddress come back as line feeds.
        Assert.Equal("1 Main Road" & vbLf & "Pune" & vbLf & "Maharashtra" & vbLf & "411001" & vbLf & "India", prefill.getAddress())
        Assert.Equal("info@acme.example", prefill.getEmail())
        ' The record has no phone element, yet the getter returns an empty string rather than
        ' Nothing.
        Assert.Equal("", prefill.getPhone())
        Assert.Equal("Private", prefill.getPublicOrPrivate())
        Assert.Equal("RoC-Pune", prefill.getROCCode())
        ' The state is the third $-part of the address, here "Maharashtra".
        Assert.Equal("Maharashtra", prefill.getState())
        ' The codes CLSH and NGOV come back as words.
        Assert.Equal("Company Limited by Share", prefill.getCategory())
        Assert.Equal("Indian Non-Government Company", prefill.getSubCategory())
        ' CStr formats the date in the current culture, so the getter must format crDat the same
        ' way.
        Assert.Equal(CStr(#4/1/2009#), prefill.getIncDate())
    End Sub

    <Fact>
    Public Sub SetDIN_FindsTheDirectorAndHandsOutHisFields()
        Dim prefill As New Prefill()

        Assert.False(prefill.setDIN("D404"))
        Assert.True(prefill.setDIN("D1"))
        ' The arrays are compared element by element in getter order. The father's name comes from
        ' namePerson, and the date of birth is given as CStr of the date.
        Assert.Equal({"Asha Rao", "Ravi Rao", CStr(#6/30/1975#), "ABCDE1234F", "Indian", "K1234567", "XYZ1234567",
                      "4 Lake View" & vbLf & "Bengaluru" & vbLf & "Karnataka" & vbLf & "560041" & vbLf & "India",
                      "Asha", "K", "Rao", "asha@example.com", "Female"},
                     {prefill.getDName(), prefill.getDFathName(), prefill.getDdob(), prefill.getDInTaxPAN(), prefill.getDNationality(),
                      prefill.getDPassportNo(), prefill.getDVoterIdCardNo(), prefill.getDAddress(), prefill.getDFName(),
                      prefill.getDMName(), prefill.getDLName(), prefill.getDEMail(), prefill.getDGender()})
    End Sub

    <Fact>
    Public Sub SetLLPIN_FindsTheLLPAndHandsOutItsFields()
        Dim prefill As New Prefill()

        Assert.False(prefill.setLLPIN("L404"))
        Assert.True(prefill.setLLPIN("L1"))
        ' getLLPState takes the third $-part of llpAddress.
        Assert.Equal({"Sample Advisors LLP", "8 Hill Street" & vbLf & "Mumbai" & vbLf & "Maharashtra" & vbLf & "400053" & vbLf & "India",
                      "llp@example.com", "Maharashtra", CStr(#11/15/2012#), "Consultancy"},
                     {prefill.getLLPName(), prefill.getLLPAddress(), prefill.getLLPEmail(), prefill.getLLPState(),
                      prefill.getLLPIncDate(), prefill.getLLPBusAct()})
    End Sub

    <Fact>
    Public Sub NCAPrefillService_RaisesCompletedWithTheResult_AndAnswersStampDuty()
        ' This test calls the NCA proxy directly, bypassing Prefill.
        Dim service As New NCAPrefillService()
        Dim done As New Threading.ManualResetEvent(False)
        Dim completed As getNCAPrefillDetailsCompletedEventArgs = Nothing
        AddHandler service.getNCAPrefillDetailsCompleted,
            Sub(sender, e)
                completed = e
                done.Set()
            End Sub
        ' The event-based async pattern captures the current SynchronizationContext when the call
        ' starts. With none set, Completed is raised on a worker thread, so the WaitOne below
        ' cannot block the event.
        Threading.SynchronizationContext.SetSynchronizationContext(Nothing)

        service.getNCAPrefillDetailsAsync(New ncaPrefillRequestDTO With {.callID = "DIN", .din = "D1"})

        ' The 30-second bound fails the test instead of hanging it if Completed never fires.
        Assert.True(done.WaitOne(30000))
        ' Reading Result would throw if the call had failed (see RaiseExceptionIfNecessary).
        Assert.Equal("Asha Rao", completed.Result.personName)
        Assert.NotNull(service.getNCAStampDutyPrefillDetails(New ncaStampDutyPrefillRequestDTO()))
    End Sub

    ''' <summary>
    ''' Each row runs as a separate case. The code NONE, whether as category (C4) or subcategory
    ''' (C6), comes back as an empty string.
    ''' </summary>
    <Theory>
    <InlineData("C2", "Company Limited by Guarantee", "Union Government Company")>
    <InlineData("C3", "Unlimited(Company)", "State Government Company")>
    <InlineData("C4", "", "Subsidiary or Foreign Company")>
    <InlineData("C5", "Company Limited by Share", "Guarantee and Association Company")>
    <InlineData("C6", "Company Limited by Share", "")>
    Public Sub Codes_AreTurnedIntoWords(ByVal cin As String, ByVal category As String, ByVal subCategory As String)
        Dim prefill As New Prefill()

        Assert.True(prefill.setCIN(cin))
        Assert.Equal(category, prefill.getCategory())
        Assert.Equal(subCategory, prefill.getSubCategory())
    End Sub

End Class
