' Stand-in for the registry's two SOAP prefill services (NCAPrefillService and PrefillService under
' /FOServicesWeb/), which cannot be reached from here. It serves both on localhost (127.0.0.1) with HttpListener
' and answers each request from the records of an XML data file:
'   <records><record callID="CIN|DIN|LLPIN" id="..."><companyOrg1>...</companyOrg1>...</record></records>
' Start: PrefillServer.exe <data file> [<port>, 8931 if left out]
Imports System.Net

Public Module PrefillServer

    ' The request element that holds the id asked for, by callID.
    Private ReadOnly IdElements As New Dictionary(Of String, String) From {{"CIN", "cin"}, {"DIN", "din"}, {"LLPIN", "bpID"}}

    Private ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"

    Public Sub Main(ByVal args() As String)
        Dim records As XElement = XElement.Load(args(0))
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://localhost:" & If(args.Length > 1, args(1), "8931") & "/FOServicesWeb/")
        listener.Start()
        Console.WriteLine("Serving the records of " & args(0) & " at " & listener.Prefixes.First())
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim reply() As Byte = Text.Encoding.UTF8.GetBytes(Answer(records, XDocument.Load(context.Request.InputStream)).ToString())
            context.Response.ContentType = "text/xml; charset=utf-8"
            context.Response.OutputStream.Write(reply, 0, reply.Length)
            context.Response.Close()
        Loop
    End Sub

    ''' <summary>
    ''' The operation's response, whose return holds the fields of the record that the request asks
    ''' for, or nothing when no record matches.
    ''' </summary>
    Private Function Answer(ByVal records As XElement, ByVal request As XDocument) As XDocument
        Dim operation As XElement = request.Root.Element(Soap + "Body").Elements().First()
        Dim dto As XElement = operation.Elements().FirstOrDefault()
        Dim callID As String = dto?.Element("callID")?.Value
        Dim record As XElement = Nothing

        If callID IsNot Nothing AndAlso IdElements.ContainsKey(callID) Then
            record = records.Elements("record").FirstOrDefault(
                Function(r) r.@callID = callID AndAlso r.@id = dto.Element(IdElements(callID))?.Value)
        End If

        Return New XDocument(New XElement(Soap + "Envelope", New XElement(Soap + "Body",
            New XElement(operation.Name.Namespace + (operation.Name.LocalName & "Response"),
                New XElement("return", record?.Elements())))))
    End Function

End Module
