''' <summary>
''' The client of FinanzOnline's rkdb web service (SOAP 1.1, document/literal), with the types of
''' the records that FormFON sends.
''' </summary>
Namespace regKasseService

    ''' <summary>
    ''' Clients send the single operation with SOAPAction "rkdb". ReplyAction "*" accepts a reply
    ''' that carries any action.
    ''' </summary>
    <ServiceContract([Namespace]:=rkdbServicePortClient.Namespace)>
    Public Interface rkdbServicePort

        ''' <summary>
        ''' XmlSerializerFormat makes WCF write and read these messages with the XmlSerializer, so
        ''' the XmlElement, XmlAttribute, XmlText and XmlIgnore attributes below decide the wire
        ''' format.
        ''' </summary>
        <OperationContract(Action:="rkdb", ReplyAction:="*"), XmlSerializerFormat>
        Function rkdb(request As rkdbRequestMessage) As rkdbResponseMessage

    End Interface

    ' Mono leaves out MessageBodyMember's namespace, so XmlElement names it too.
    <MessageContract(IsWrapped:=False)>
    Public Class rkdbRequestMessage
        <MessageBodyMember([Namespace]:=rkdbServicePortClient.Namespace), XmlElement([Namespace]:=rkdbServicePortClient.Namespace)>
        Public rkdbRequest As rkdbRequest
    End Class

    ''' <summary>
    ''' IsWrapped False puts rkdbResponse directly under the SOAP Body, with no operation wrapper
    ''' element around it.
    ''' </summary>
    <MessageContract(IsWrapped:=False)>
    Public Class rkdbResponseMessage
        <MessageBodyMember([Namespace]:=rkdbServicePortClient.Namespace), XmlElement([Namespace]:=rkdbServicePortClient.Namespace)>
        Public rkdbResponse As rkdbResponse
    End Class

    ''' <summary>
    ''' The Order values fix the sequence in which the child elements are written, so renumbering
    ''' them reorders the XML that the service receives.
    ''' </summary>
    <XmlType([Namespace]:=rkdbServicePortClient.Namespace)>
    Public Class rkdbRequest
        <XmlElement(Order:=0)> Public tid As String
        <XmlElement(Order:=1)> Public benid As String
        <XmlElement(Order:=2)> Public id As String
        <XmlElement(Order:=3)> Public art_uebermittlung As art_uebermittlung
        <XmlElement(Order:=4)> Public erzwinge_asynchron As Boolean
        ''' <summary>
        ''' This follows XmlSerializer's Specified convention: erzwinge_asynchron is written only
        ''' while this is True, and otherwise the element is left out whatever its value.
        ''' </summary>
        <XmlIgnore> Public erzwinge_asynchronSpecified As Boolean
        ''' <summary>
        ''' The field is typed as Object but lists one allowed type, so only a rkdb instance
        ''' (written as element rkdb) or Nothing serializes; any other type fails at send time.
        ''' </summary>
        <XmlElement("rkdb", GetType(rkdb), Order:=5)> Public Item As Object
    End Class

    <XmlType([Namespace]:=rkdbServicePortClient.Namespace)>
    Public Enum art_uebermittlung
        ''' <summary>
        ''' Enum members go on the wire by name, so renaming T or P changes the text the service
        ''' gets.
        ''' </summary>
        T
        P
    End Enum

    <XmlType([Namespace]:=rkdbServicePortClient.Namespace)>
    Public Class rkdb
        <XmlElement(Order:=0)> Public paket_nr As String
        <XmlElement(Order:=1)> Public ts_erstellung As Date
        ''' <summary>
        ''' The runtime type of each item picks its element name, so one package can mix record
        ''' kinds in any order. An item of an unlisted type makes serialization fail.
        ''' </summary>
        <XmlElement("registrierung_se", GetType(registrierung_se), Order:=2),
         XmlElement("registrierung_kasse", GetType(registrierung_kasse), Order:=2),
         XmlElement("registrierung_ggs", GetType(registrierung_ggs), Order:=2),
         XmlElement("belegpruefung", GetType(belegpruefung), Order:=2)>
        Public Items As Object()
    End Class

    <XmlType([Namespace]:=rkdbServicePortClient.Namespace)>
    Public Class registrierung_se
        <XmlElement(Order:=0)> Public satznr As String
        <XmlElement(Order:=1)> Public kundeninfo As String
        <XmlElement(Order:=2)> Public art_se As art_se
        <XmlElement(Order:=3)> Public vda_id As String
        ''' <summary>
        ''' Holds a zertifikatsseriennummer instance, written as an element whose text is Value and
        ''' whose optional attribute is hex.
        ''' </summary>
        <XmlElement("zertifikatsseriennummer", GetType(zertifikatsseriennummer), Order:=4)> Public Item As Object
    End Class

    <XmlType([Namespace]:=rkdbServicePortClient.Namespace)>
    Public Enum art_se
        SIGNATURKARTE
        EIGENES_HSM
        HSM_DIENSTLEISTER
    End Enum

    <XmlType([Namespace]:=rkdbServicePortClient.Namespace)>
    Public Class zertifikatsseriennummer
        <XmlAttribute> Public hex As Boolean
        ''' <summary>
        ''' The hex attribute is written only while this is True; left False, the serial goes out
        ''' without hex whatever hex holds.
        ''' </summary>
        <XmlIgnore> Public hexSpecified As Boolean
        <XmlText> Public Value As String
    End Class

    <XmlType([Namespace]:=rkdbServicePortClient.Namespace)>
    Public Class registrierung_kasse
        <XmlElement(Order:=0)> Public satznr As String
        <XmlElement(Order:=1)> Public kundeninfo As String
        <XmlElement(Order:=2)> Public kassenidentifikationsnummer As String
        <XmlElement(Order:=3)> Public anmerkung As String
        <XmlElement(Order:=4)> Public benutzerschluessel As String
    End Class

    <XmlType([Namespace]:=rkdbServicePortClient.Namespace)>
    Public Class belegpruefung
        <XmlElement(Order:=0)> Public satznr As String
        <XmlElement(Order:=1)> Public kundeninfo As String
        <XmlElement(Order:=2)> Public beleg As String
    End Class

    <XmlType([Namespace]:=rkdbServicePortClient.Namespace)>
    Public Class registrierung_ggs
        <XmlElement(Order:=0)> Public satznr As String
        <XmlElement(Order:=1)> Public kundeninfo As String
    End Class

    ''' <summary>
    ''' The class has no members, so the XmlSerializer skips whatever the reply carries inside
    ''' rkdbResponse. The caller learns only that no fault came back.
    ''' </summary>
    <XmlType([Namespace]:=rkdbServicePortClient.Namespace)>
    Public Class rkdbResponse
    End Class

    Public Class rkdbServicePortClient
        Inherits ClientBase(Of rkdbServicePort)

        Public Const [Namespace] As String = "https://finanzonline.bmf.gv.at/rkdb"

        ''' <summary>
        ''' The binding and endpoint come from the caller, so nothing is read from configuration
        ''' files.
        ''' </summary>
        Public Sub New(binding As Channels.Binding, remoteAddress As EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        Public Function rkdb(rkdbRequest As rkdbRequest) As rkdbResponse
            ' Wraps the request in the message contract and unwraps the reply. A SOAP fault from
            ' the service surfaces as an exception thrown by the Channel call, not as a returned
            ' value.
            Return Channel.rkdb(New rkdbRequestMessage With {.rkdbRequest = rkdbRequest}).rkdbResponse
        End Function

    End Class

End Namespace
