''' <summary>
''' The client of FinanzOnline's session web service (SOAP 1.1, document/literal), with the
''' operations login and logout that FormFON calls.
''' </summary>
Namespace sessionService

    ''' <summary>
    ''' This contract has no XmlSerializerFormat, unlike rkdb's, so the DataContractSerializer
    ''' writes these bodies, and DataMember attributes rather than XmlElement attributes control
    ''' their XML.
    ''' </summary>
    <ServiceContract([Namespace]:=sessionServicePortClient.Namespace)>
    Public Interface sessionServicePort

        <OperationContract(Action:="login", ReplyAction:="*")>
        Function login(request As loginRequest) As loginResponse

        <OperationContract(Action:="logout", ReplyAction:="*")>
        Function logout(request As logoutRequest) As logoutResponse

    End Interface

    <MessageContract(IsWrapped:=False)>
    Public Class loginRequest
        ''' <summary>
        ''' Name makes the body element loginRequest in the session namespace. With IsWrapped False,
        ''' it is the direct child of the SOAP Body.
        ''' </summary>
        <MessageBodyMember(Name:="loginRequest", [Namespace]:=sessionServicePortClient.Namespace)>
        Public Body As loginRequestBody
    End Class

    ''' <summary>
    ''' The DataContract namespace puts the child elements tid, benid, pin and herstellerid in the
    ''' session namespace as well.
    ''' </summary>
    <DataContract([Namespace]:=sessionServicePortClient.Namespace)>
    Public Class loginRequestBody
        ''' <summary>
        ''' The DataContractSerializer reads and writes members in Order sequence. An element that
        ''' arrives out of that sequence is not matched, and its member keeps its default.
        ''' </summary>
        <DataMember(Order:=0)> Public tid As String
        <DataMember(Order:=1)> Public benid As String
        <DataMember(Order:=2)> Public pin As String
        <DataMember(Order:=3)> Public herstellerid As String
    End Class

    <MessageContract(IsWrapped:=False)>
    Public Class loginResponse
        <MessageBodyMember(Name:="loginResponse", [Namespace]:=sessionServicePortClient.Namespace)>
        Public Body As loginResponseBody
    End Class

    <DataContract([Namespace]:=sessionServicePortClient.Namespace)>
    Public Class loginResponseBody
        <DataMember(Order:=0)> Public id As String
        ''' <summary>
        ''' If the reply has no rc element, rc stays at the Integer default 0.
        ''' </summary>
        <DataMember(Order:=1)> Public rc As Integer
        <DataMember(Order:=2)> Public msg As String
    End Class

    <MessageContract(IsWrapped:=False)>
    Public Class logoutRequest
        <MessageBodyMember(Name:="logoutRequest", [Namespace]:=sessionServicePortClient.Namespace)>
        Public Body As logoutRequestBody
    End Class

    <DataContract([Namespace]:=sessionServicePortClient.Namespace)>
    Public Class logoutRequestBody
        <DataMember(Order:=0)> Public tid As String
        <DataMember(Order:=1)> Public benid As String
        <DataMember(Order:=2)> Public id As String
    End Class

    <MessageContract(IsWrapped:=False)>
    Public Class logoutResponse
        <MessageBodyMember(Name:="logoutResponse", [Namespace]:=sessionServicePortClient.Namespace)>
        Public Body As logoutResponseBody
    End Class

    <DataContract([Namespace]:=sessionServicePortClient.Namespace)>
    Public Class logoutResponseBody
        <DataMember(Order:=0)> Public rc As Integer
        <DataMember(Order:=1)> Public msg As String
    End Class

    Public Class sessionServicePortClient
        Inherits ClientBase(Of sessionServicePort)

        Public Const [Namespace] As String = "https://finanzonline.bmf.gv.at/fon/ws/session"

        ''' <summary>
        ''' The binding and endpoint come from the caller; nothing is read from configuration.
        ''' </summary>
        Public Sub New(binding As Channels.Binding, remoteAddress As EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' Returns the new session id; rc 0 is success.
        ''' </summary>
        Public Function login(tid As String, benid As String, pin As String, herstellerid As String, ByRef rc As Integer, ByRef msg As String) As String
            ' The id is returned even when rc is not 0, so a caller must check rc before treating
            ' the id as a session.
            Dim response = Channel.login(New loginRequest With {.Body = New loginRequestBody With {.tid = tid, .benid = benid, .pin = pin, .herstellerid = herstellerid}})
            rc = response.Body.rc
            msg = response.Body.msg
            Return response.Body.id
        End Function

        ''' <summary>
        ''' Ends the session and returns rc.
        ''' </summary>
        Public Function logout(tid As String, benid As String, id As String, ByRef msg As String) As Integer
            ' Unlike login, the session id goes in rather than out, and rc is the return value,
            ' with msg passed back through ByRef.
            Dim response = Channel.logout(New logoutRequest With {.Body = New logoutRequestBody With {.tid = tid, .benid = benid, .id = id}})
            msg = response.Body.msg
            Return response.Body.rc
        End Function

    End Class

End Namespace
