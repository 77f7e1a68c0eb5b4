' A stand-in for FinanzOnline's session and rkdb web services: one HTTPS server on localhost that
' speaks SOAP 1.1 as they do, for the one participant it was started with. It keeps the sessions
' and what the records register, and prints a line for each request and record it takes.

Public Class FinanzOnlineServer

    Private Shared ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Shared ReadOnly Rkdb As XNamespace = "https://finanzonline.bmf.gv.at/rkdb"

    Private ReadOnly Participant As String
    Private ReadOnly Certificate As X509Certificate2
    Private ReadOnly Listener As TcpListener

    ''' <summary>
    ''' The live sessions: session id to "tid/benid".
    ''' </summary>
    Public ReadOnly Sessions As New Dictionary(Of String, String)

    ''' <summary>
    ''' The registered signature units' certificate serials.
    ''' </summary>
    Public ReadOnly SignatureUnits As New List(Of String)

    ''' <summary>
    ''' The registered Kassen: Kasse id to AES key.
    ''' </summary>
    Public ReadOnly Kassen As New Dictionary(Of String, String)

    ''' <summary>
    ''' The receipt codes that were checked.
    ''' </summary>
    Public ReadOnly Receipts As New List(Of String)

    ''' <summary>
    ''' Starts serving on localhost:port (0: any free port) with the certificate in pfxFile.
    ''' </summary>
    Public Sub New(port As Integer, tid As String, benid As String, pin As String, pfxFile As String)
        Participant = tid & "/" & benid & "/" & pin
        Certificate = New X509Certificate2(pfxFile, "")
        Listener = New TcpListener(IPAddress.Loopback, port)
        Listener.Start()
        Call New Thread(AddressOf Serve) With {.IsBackground = True}.Start()
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(Listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Private Sub Serve()
        Do
            Dim client = Listener.AcceptTcpClient()
            Call New Thread(Sub() Talk(client)).Start()
        Loop
    End Sub

    ''' <summary>
    ''' Answers the one HTTP request of a connection, then closes it.
    ''' </summary>
    Private Sub Talk(client As TcpClient)
        Using connection As TcpClient = client, stream As New SslStream(client.GetStream())
            stream.AuthenticateAsServer(Certificate)
            Dim headers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Dim line = ReadLine(stream)
            Do
                line = ReadLine(stream)
                If line <> "" Then headers(line.Split(":"c)(0)) = line.Substring(line.IndexOf(":"c) + 1).Trim()
            Loop While line <> ""
            Dim body(CInt(headers("Content-Length")) - 1) As Byte
            Dim read = 0
            Do While read < body.Length
                read += stream.Read(body, read, body.Length - read)
            Loop
            Dim status = "200 OK", answer As XElement
            Try
                SyncLock Sessions
                    answer = Handle(headers("SOAPAction").Trim(""""c), XDocument.Parse(Encoding.UTF8.GetString(body)).Root.Element(Soap + "Body").Elements().First())
                End SyncLock
            Catch ex As Exception
                Console.WriteLine("  fault: " & ex.Message)
                status = "500 Internal Server Error"
                answer = <s:Fault xmlns:s="http://schemas.xmlsoap.org/soap/envelope/"><faultcode>s:Client</faultcode><faultstring><%= ex.Message %></faultstring></s:Fault>
            End Try
            Dim envelope = Encoding.UTF8.GetBytes(<s:Envelope xmlns:s="http://schemas.xmlsoap.org/soap/envelope/"><s:Body><%= answer %></s:Body></s:Envelope>.ToString(SaveOptions.DisableFormatting))
            Write(stream, "HTTP/1.1 " & status & vbCrLf & "Content-Type: text/xml; charset=utf-8" & vbCrLf & "Content-Length: " & envelope.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
            stream.Write(envelope, 0, envelope.Length)
        End Using
    End Sub

    Private Shared Function ReadLine(stream As Stream) As String
        Dim line As New StringBuilder
        Dim c = stream.ReadByte()
        Do While c >= 0 AndAlso c <> 10
            If c <> 13 Then line.Append(ChrW(c))
            c = stream.ReadByte()
        Loop
        Return line.ToString()
    End Function

    Private Shared Sub Write(stream As Stream, text As String)
        stream.Write(Encoding.ASCII.GetBytes(text), 0, text.Length)
    End Sub

    ''' <summary>
    ''' Answers one request, the first element of the SOAP body, by its SOAPAction.
    ''' </summary>
    Private Function Handle(action As String, request As XElement) As XElement
        Dim field = Function(name As String) CStr(request.Element(request.Name.Namespace + name))
        Dim user = field("tid") & "/" & field("benid")
        ' A session here lasts until logout or until Sessions is cleared. It never times out,
        ' unlike FinanzOnline's own sessions, which expire.
        Dim live = Function() Sessions.ContainsKey(field("id")) AndAlso Sessions(field("id")) = user
        Console.WriteLine(action & " " & request.Name.LocalName & " from " & user)
        Select Case action & " " & request.Name.ToString()
            Case "login {https://finanzonline.bmf.gv.at/fon/ws/session}loginRequest"
                ' Only the one tid, benid and pin given at start can log in; every other
                ' combination gets rc -4.
                If user & "/" & field("pin") <> Participant Then
                    Return <loginResponse xmlns="https://finanzonline.bmf.gv.at/fon/ws/session"><rc>-4</rc><msg>Die Zugangsdaten sind ungültig.</msg></loginResponse>
                End If
                Dim id = Guid.NewGuid().ToString("N")
                Sessions(id) = user
                Console.WriteLine("  session " & id)
                Return <loginResponse xmlns="https://finanzonline.bmf.gv.at/fon/ws/session"><id><%= id %></id><rc>0</rc><msg/></loginResponse>
            Case "logout {https://finanzonline.bmf.gv.at/fon/ws/session}logoutRequest"
                Dim ended = live() AndAlso Sessions.Remove(field("id"))
                Return <logoutResponse xmlns="https://finanzonline.bmf.gv.at/fon/ws/session"><rc><%= If(ended, 0, -1) %></rc><msg><%= If(ended, "", "Die Session ist ungültig.") %></msg></logoutResponse>
            Case "rkdb {https://finanzonline.bmf.gv.at/rkdb}rkdbRequest"
                If Not live() Then
                    Throw New InvalidOperationException("Die Session ist ungültig oder abgelaufen.")
                End If
                Dim package = request.Element(Rkdb + "rkdb")
                Return <rkdbResponse xmlns="https://finanzonline.bmf.gv.at/rkdb">
                           <paket_nr><%= CStr(package.Element(Rkdb + "paket_nr")) %></paket_nr>
                           <art_uebermittlung><%= field("art_uebermittlung") %></art_uebermittlung>
                           <ts_erstellung><%= Now.ToString("s") %></ts_erstellung>
                           <info>Paket verarbeitet</info>
                           <%= package.Elements().Skip(2).Select(AddressOf Record) %>
                       </rkdbResponse>
        End Select
        Throw New InvalidOperationException("Unbekannte Anfrage: " & action & " " & request.Name.ToString())
    End Function

    ''' <summary>
    ''' Takes one record of an rkdb package and returns its result.
    ''' </summary>
    Private Function Record(element As XElement) As XElement
        Dim field = Function(name As String) CStr(element.Element(Rkdb + name))
        Dim rc = 0, msg = "OK"
        Select Case element.Name.LocalName
            Case "registrierung_se"
                SignatureUnits.Add(field("zertifikatsseriennummer"))
                Console.WriteLine("  registrierung_se: zertifikatsseriennummer " & field("zertifikatsseriennummer") & " hex=" & element.Element(Rkdb + "zertifikatsseriennummer").@hex)
            Case "registrierung_kasse"
                Kassen(field("kassenidentifikationsnummer")) = field("benutzerschluessel")
                Console.WriteLine("  registrierung_kasse: " & field("kassenidentifikationsnummer") & " benutzerschluessel " & field("benutzerschluessel"))
            Case "belegpruefung"
                Receipts.Add(field("beleg"))
                Console.WriteLine("  belegpruefung: " & field("beleg"))
                Dim parts = field("beleg").Split("_"c)
                ' Only the third underscore-separated field, the Kasse id, is looked up among the
                ' registered Kassen. The receipt's signature is not checked, whereas FinanzOnline
                ' verifies it.
                If parts.Length < 3 OrElse Not Kassen.ContainsKey(parts(2)) Then
                    rc = 1
                    msg = "Die Kasse des Belegs ist nicht registriert."
                End If
            Case Else
                rc = 1
                msg = "Nicht unterstützt: " & element.Name.LocalName
        End Select
        Return <result xmlns="https://finanzonline.bmf.gv.at/rkdb"><satznr><%= field("satznr") %></satznr><rkdbMessage><rc><%= rc %></rc><msg><%= msg %></msg></rkdbMessage></result>
    End Function

End Class

Module Program

    ''' <summary>
    ''' Arguments: port tid benid pin pfxFile.
    ''' </summary>
    Sub Main(args As String())
        Dim server As New FinanzOnlineServer(CInt(args(0)), args(1), args(2), args(3), args(4))
        Console.WriteLine("FinanzOnline stand-in on https://localhost:" & server.Port & " for " & args(1) & "/" & args(2))
        Thread.Sleep(Timeout.Infinite)
    End Sub

End Module
