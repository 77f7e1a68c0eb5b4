' Registers a cash register with the FinanzOnline web services. A login first obtains a session
' ID. That session then authorises registering a signature unit, registering the register itself,
' and checking start and monthly receipts. Credentials come from stored settings and the form's
' text boxes, while the register ID, AES key, certificate number and receipt codes come from
' database variables. Bind copies text-box values into the private properties that the request
' builders read, and enables the registration buttons only while a session ID exists. Each service
' call creates and opens a fresh client, sends one request and closes it, or aborts it on an
' exception.
Imports System.ServiceModel
Imports IntraSell_Finanzonline_Plugin.sessionService
Imports IntraSell_Finanzonline_Plugin.regKasseService
Imports IntraSell_DLL

Public Class FormFON

    Private Property PIN As String

    Private Property TeilnehmerIdentifaktion As String

    Private Property BenutzerIdentifaktion As String

    Private Property Zertifikat_SerienNummer_HEX As String

    ''' <summary>
    ''' Sent as herstellerid on login; unlike the other credentials it is never read from settings,
    ''' the form or the database.
    ''' </summary>
    Private Property HerstellerIdentifikation_UIDNummer As String = "HERSTELLER_UID_PLACEHOLDER"

    Private Property AES As String

    ''' <summary>
    ''' Empty until a login returns code 0. Bind uses it to enable the registration buttons, and
    ''' every rkdb request sends it as id.
    ''' </summary>
    Private Property SessionID As String

    ''' <summary>
    ''' Set only from TextBoxKassaId when registering the register, then passed as the register
    ''' identification number.
    ''' </summary>
    Private Property KassaId As String

    ''' <summary>
    ''' One settings store serves credential loading and saving, the database connection string and
    ''' the optional service base address.
    ''' </summary>
    Dim settings As New ClassSettings

    Private Sub FormFON_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The order matters. LoadSettings fills the text boxes, and Bind copies them into the
        ' properties. LoadDataFromKassa then overwrites the AES and certificate boxes with
        ' database values, which reach the properties only at the next Bind, that is, at the next
        ' button click.
        Try
            LoadSettings()
            Bind()
            LoadDataFromKassa()

        Catch ex As Exception
            HandleAppError(True)
        End Try

    End Sub

    Sub LoadSettings()
        Try
            TeilnehmerIdentifaktion = settings.Read("TeilnehmerIdentifaktion")
            BenutzerIdentifaktion = settings.Read("BenutzerIdentifaktion")

            Zertifikat_SerienNummer_HEX = settings.Read("Zertifikat_SerienNummer_HEX")
            PIN = settings.Read("PIN")
            AES = settings.Read("AES")

            txtTeilnehmerID.Text = TeilnehmerIdentifaktion
            txtBenutzerID.Text = BenutzerIdentifaktion

            txtZertifikatHEX.Text = Zertifikat_SerienNummer_HEX
            txtPIN.Text = PIN
            ' An empty stored AES leaves the box as it was; LoadDataFromKassa fills it from the
            ' database afterwards in any case.
            If AES <> "" Then
                txtAES.Text = AES
            End If
        Catch ex As Exception
            HandleAppError(True)
        End Try

    End Sub

    Public Sub LoadDataFromKassa()

        Try
            ' The shared connection gets the stored connection string only while it is not open,
            ' so an already open connection is used unchanged.
            If FunctionsDB.CurrentDB.State <> ConnectionState.Open Then
                FunctionsDB.CurrentDB.ConnectionString = settings.Read("intrasell_daten_2_ConnectionString")
            End If

            TextBoxKassaId.Text = FunctionsVars.VarValue("REG_KASSE_IDENTIFIKATION")
            txtAES.Text = FunctionsVars.VarValue("REG_KASSE_AES")

            ' The variable holds the serial number as a decimal integer and is shown as lowercase
            ' hex, e.g. "255" becomes "ff". A non-numeric or out-of-range value throws here, so
            ' the receipt-code box below stays unfilled.
            txtZertifikatHEX.Text = Integer.Parse(FunctionsVars.VarValue("REG_KASSE_ZERTIFIKAT")).ToString("x")
            ' Checked first, so a register without a stored start-receipt code still loads the
            ' rest of the form.
            If FunctionsVars.ExistsVarValue("REG_KASSE_STARTBELEG_MASCHINENLESBARENCODE_PAR10") Then
                TextBoxBelegpruefung.Text = FunctionsVars.VarValue("REG_KASSE_STARTBELEG_MASCHINENLESBARENCODE_PAR10")
            End If

        Catch ex As Exception

            HandleAppError(True)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the properties, not the text boxes, so it must follow Bind. The session ID and
    ''' register ID are not persisted.
    ''' </summary>
    Sub SaveSettings()

        settings.Write("TeilnehmerIdentifaktion", TeilnehmerIdentifaktion)
        settings.Write("BenutzerIdentifaktion", BenutzerIdentifaktion)

        settings.Write("Zertifikat_SerienNummer_HEX", Zertifikat_SerienNummer_HEX)
        settings.Write("PIN", PIN)
        settings.Write("AES", AES)
    End Sub

    ''' <summary>
    ''' Called before every service call and after each login or logout, so requests always use the
    ''' current box contents and the buttons track the session state.
    ''' </summary>
    Sub Bind()
        TeilnehmerIdentifaktion = txtTeilnehmerID.Text
        BenutzerIdentifaktion = txtBenutzerID.Text

        PIN = txtPIN.Text

        Zertifikat_SerienNummer_HEX = txtZertifikatHEX.Text
        AES = txtAES.Text
        txtSessionID.Text = SessionID

        ' Any non-empty session ID counts as logged in; nothing here checks whether the server
        ' still accepts it.
        Dim xVorhanden As Boolean = SessionID <> ""
        btnLogout.Enabled = Not xVorhanden
        btnLogout.Enabled = xVorhanden

        btnRegSE.Enabled = xVorhanden
        btnRegKA.Enabled = xVorhanden
        btnRegSTBEL.Enabled = xVorhanden
        btnRegMOBEL.Enabled = xVorhanden

    End Sub

    ''' <summary>
    ''' Builds a new HTTPS client on each call. The caller must Open it and then Close or Abort it.
    ''' </summary>
    Function GetSessionClient() As sessionService.sessionServicePortClient

        Dim binding As New BasicHttpsBinding

        Dim endpoint As New EndpointAddress(ServiceAddress("https://finanzonline.bmf.gv.at:443/fonws/ws/session"))

        Dim client As New sessionService.sessionServicePortClient(binding, endpoint)

        Return client
    End Function

    Function GetRKClient() As regKasseService.rkdbServicePortClient

        Dim binding As New BasicHttpsBinding
        Dim endpoint As New EndpointAddress(ServiceAddress("https://finanzonline.bmf.gv.at:443/fonws/ws/rkdb"))


        Dim client As New regKasseService.rkdbServicePortClient(binding, endpoint)

        Return client
    End Function

    ''' <summary>
    ''' Where the setting FinanzOnline_BaseAddress is set, it takes the place of the address's
    ''' scheme, host and port.
    ''' </summary>
    Function ServiceAddress(address As String) As String
        Dim baseAddress As String = settings.Read("FinanzOnline_BaseAddress")
        ' With a base address set, only the path of the given address is appended, e.g. base plus
        ' "/fonws/ws/session". A base ending in "/" therefore yields a doubled slash.
        Return If(baseAddress = "", address, baseAddress & New Uri(address).AbsolutePath)
    End Function

    Private Sub btnLogin_Click(sender As Object, e As EventArgs) Handles btnLogin.Click
        Dim client As sessionService.sessionServicePortClient = Nothing
        Try

            IntraSell_DLL.ModuleLog.WriteLog("Login in Finanzonline ...")

            ' Bind and SaveSettings run before the call, so the typed credentials are used and
            ' stored even if the login fails.
            Bind()
            SaveSettings()

            client = GetSessionClient()
            client.Open()

            Dim request = CreateLoginRequest()

            Dim response As Integer
            Dim message As String = ""
            ' The session ID comes back as the return value, while status and text come back
            ' through the ByRef response and message arguments. Only response 0 is treated as
            ' success.
            Dim newSessionID As String = client.login(
                                         request.Body.tid,
                                         request.Body.benid,
                                         request.Body.pin,
                                         request.Body.herstellerid,
                                         response,
                                         message
                                     )
            If response = 0 Then

                Me.SessionID = newSessionID
            Else
                ' Any other code clears the session, so a failed re-login also disables the
                ' registration buttons.
                Me.SessionID = ""
                MsgBox("Fehler beim Login. Response=" & response)
            End If

            client.Close()

            ' This second Bind shows the new session ID and enables or disables the buttons to
            ' match.
            Bind()
            IntraSell_DLL.ModuleLog.WriteLog("Login. Response: " & response)
            IntraSell_DLL.ModuleLog.WriteLog("Login. Message: " & message)

        Catch ex As Exception
            ' Abort rather than Close, because Close on a faulted channel throws again. After an
            ' exception the previous session ID stays as it was.
            If client IsNot Nothing Then client.Abort()
            IntraSell_DLL.ModuleLog.WriteLog("Fehler beim Login, Ursache: " & ex.Message)
            MsgBox("FEHLER " & ex.Message)
        End Try


    End Sub


    Private Sub btnLogout_Click(sender As Object, e As EventArgs) Handles btnLogout.Click

        Dim client As sessionService.sessionServicePortClient = Nothing
        Try
            IntraSell_DLL.ModuleLog.WriteLog("Logoff in Finanzonline ...")

            Bind()
            client = GetSessionClient()
            client.Open()

            Dim message As String = ""
            ' The returned code is not checked. The session is cleared whenever the call returns,
            ' but it stays set if the call throws.
            Dim response As Integer = client.logout(Me.TeilnehmerIdentifaktion, Me.BenutzerIdentifaktion, SessionID, message)
            SessionID = ""
            client.Close()
            Bind()
            MsgBox("OK")
            IntraSell_DLL.ModuleLog.WriteLog("Logoff DONE.")
        Catch ex As Exception
            If client IsNot Nothing Then client.Abort()
            IntraSell_DLL.ModuleLog.WriteLog("Fehler beim Logout, Ursache: " & ex.Message)
            MsgBox("FEHLER " & ex.Message)
        End Try

    End Sub

    Private Sub btnRegSE_Click(sender As Object, e As EventArgs) Handles btnRegSE.Click
        Dim client As regKasseService.rkdbServicePortClient = Nothing
        Try
            IntraSell_DLL.ModuleLog.WriteLog("Registriere Signatur Einheit ... ")
            Bind()
            SaveSettings()

            Me.TeilnehmerIdentifaktion = txtTeilnehmerID.Text
            Me.BenutzerIdentifaktion = txtBenutzerID.Text

            Me.Zertifikat_SerienNummer_HEX = txtZertifikatHEX.Text

            client = GetRKClient()
            client.Open()

            Dim response As rkdbResponse
            ' The reply is shown only through ToString, and none of its fields are inspected, so
            ' "OK" appears whatever the server reports inside it.
            response = client.rkdb(SignaturEinheitRequest())
            client.Close()

            MsgBox("OK " & response.ToString())
            IntraSell_DLL.ModuleLog.WriteLog("Registriere Signatur Einheit Done.")
        Catch ex As Exception
            If client IsNot Nothing Then client.Abort()
            IntraSell_DLL.ModuleLog.WriteLog("Fehler beim Registrieren, Ursache: " & ex.Message)
            MsgBox("FEHLER " & ex.Message)
        End Try


    End Sub

    Private Sub btnRegKA_Click(sender As Object, e As EventArgs) Handles btnRegKA.Click
        Dim client As regKasseService.rkdbServicePortClient = Nothing
        Try
            IntraSell_DLL.ModuleLog.WriteLog("Registriere Kassa ...")
            Bind()
            SaveSettings()

            Me.TeilnehmerIdentifaktion = txtTeilnehmerID.Text
            Me.BenutzerIdentifaktion = txtBenutzerID.Text

            Me.Zertifikat_SerienNummer_HEX = txtZertifikatHEX.Text
            ' Only this handler fills KassaId before RegistrierungKasseRequest reads it.
            Me.KassaId = TextBoxKassaId.Text

            client = GetRKClient()
            client.Open()

            Dim response = client.rkdb(RegistrierungKasseRequest(KassaId))
            client.Close()

            MsgBox("OK. Response: " & response.ToString())
            IntraSell_DLL.ModuleLog.WriteLog("Registriere Kassa Done.")

        Catch ex As Exception
            If client IsNot Nothing Then client.Abort()
            IntraSell_DLL.ModuleLog.WriteLog("Fehler beim Registrieren, Ursache: " & ex.Message)
            MsgBox("FEHLER " & ex.Message)
        End Try


    End Sub

    Private Sub btnRegSTBEL_Click(sender As Object, e As EventArgs) Handles btnRegSTBEL.Click

        Dim client As regKasseService.rkdbServicePortClient = Nothing
        Try
            IntraSell_DLL.ModuleLog.WriteLog("Registriere Startbeleg ...")
            ' The start-receipt code is re-read from the database variable on every click,
            ' overwriting any edit in the box before it is sent.
            TextBoxBelegpruefung.Text = FunctionsVars.VarValue("REG_KASSE_STARTBELEG_MASCHINENLESBARENCODE_PAR10")
            Bind()
            SaveSettings()

            Dim maschinenlesbarenCode As String = TextBoxBelegpruefung.Text
            Dim response As rkdbResponse

            client = GetRKClient()
            client.Open()

            response = client.rkdb(BelegpruefungRequest(maschinenlesbarenCode))
            client.Close()

            MsgBox("OK - Response: " & response.ToString)
            IntraSell_DLL.ModuleLog.WriteLog("Registriere Startbeleg Done.")
        Catch ex As Exception
            If client IsNot Nothing Then client.Abort()
            IntraSell_DLL.ModuleLog.WriteLog("Fehler beim Belegpruefung, Ursache: " & ex.Message)
            MsgBox("FEHLER " & ex.Message)
        End Try


    End Sub

    Private Sub btnRegMOBEL_Click(sender As Object, e As EventArgs) Handles btnRegMOBEL.Click

        Dim client As regKasseService.rkdbServicePortClient = Nothing
        Try
            IntraSell_DLL.ModuleLog.WriteLog("Registriere Startbeleg ...")
            ' This handler reads the monthly-receipt variable but sends it through the same
            ' BelegpruefungRequest as the start receipt.
            TextBoxBelegpruefung.Text = FunctionsVars.VarValue("REG_KASSE_MONATSBELEG_MASCHINENLESBARENCODE_PAR10")
            Bind()
            SaveSettings()

            Dim maschinenlesbarenCode As String = TextBoxBelegpruefung.Text
            Dim response As rkdbResponse

            client = GetRKClient()
            client.Open()

            response = client.rkdb(BelegpruefungRequest(maschinenlesbarenCode))
            client.Close()

            MsgBox("OK - Response: " & response.ToString)
            IntraSell_DLL.ModuleLog.WriteLog("Registriere Startbeleg Done.")
        Catch ex As Exception
            If client IsNot Nothing Then client.Abort()
            IntraSell_DLL.ModuleLog.WriteLog("Fehler beim Belegpruefung, Ursache: " & ex.Message)
            MsgBox("FEHLER " & ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' The caller uses only Body, passing its fields as separate arguments to login.
    ''' </summary>
    Private Function CreateLoginRequest() As loginRequest

        Return New loginRequest() With {
            .Body = New loginRequestBody() With {
                .benid = Me.BenutzerIdentifaktion,
                .herstellerid = Me.HerstellerIdentifikation_UIDNummer,
                .pin = Me.PIN,
                .tid = Me.TeilnehmerIdentifaktion
                    }
            }
    End Function
    'RegistrierungDES
    Private Function SignaturEinheitRequest() As rkdbRequest

        ' hexSpecified must be True so the serializer actually emits the hex flag. Value is
        ' whatever txtZertifikatHEX held at the last Bind.
        Dim zertifikatssnr As New regKasseService.zertifikatsseriennummer With {
            .Value = Me.Zertifikat_SerienNummer_HEX,
            .hex = True,
            .hexSpecified = True
        }

        Dim registrierungSE As New regKasseService.registrierung_se() With {
            .art_se = regKasseService.art_se.SIGNATURKARTE,
            .vda_id = "AT1",
            .kundeninfo = "Talsavik IntraSell EasyKassa",
            .satznr = "1",
            .Item = zertifikatssnr   'zertifikatsseriennummer
        }
        ' A single-record package; paket_nr and satznr are fixed at "1", and the timestamp is the
        ' local current time.
        Dim rkdb As New regKasseService.rkdb() With {
           .paket_nr = "1",
           .ts_erstellung = Now,
           .Items = New Object() {registrierungSE}
        }


        ' erzwinge_asynchronSpecified makes the False value get sent. The other builders leave it
        ' unset, so the element is omitted there.
        Dim rkdbRequest As New regKasseService.rkdbRequest() With {
            .id = Me.SessionID,
            .art_uebermittlung = regKasseService.art_uebermittlung.P,
            .benid = Me.BenutzerIdentifaktion,
            .tid = Me.TeilnehmerIdentifaktion,
            .Item = rkdb,
            .erzwinge_asynchron = False,
            .erzwinge_asynchronSpecified = True
        }

        Return rkdbRequest
    End Function
    'RegistrierungKASSA
    Private Function RegistrierungKasseRequest(kassenidentifikationsnummer As String) As rkdbRequest

        'a) Registrierung Kasse: registrierung_kasse(kassenidentifikationsnummer, benutzerschluessel, anmerkung, kundeninfo, satznr)
        'kassenidentifikationsnummer = KASSA ID (beliebiger eindeutiger, ALPHANUMERISCH sein soll), weil BMF verbietet Ziffer.
        'benutzerschluessel: AES Schlüssel
        'anmerkung: Anmerkung zur Kasse
        'kundeninfo: Kundeninformation
        'satznr: 1
        Dim registrierungKasse As New regKasseService.registrierung_kasse() With {
            .anmerkung = "Talsavik IntraSell EasyKassa",
            .benutzerschluessel = Me.AES,
            .kassenidentifikationsnummer = kassenidentifikationsnummer,
            .kundeninfo = "Talsavik IntraSell EasyKassa",
            .satznr = "1"
        }

        ' The benutzerschluessel sent is the AES property, i.e. txtAES at the last Bind, which
        ' after loading holds the REG_KASSE_AES variable.
        Dim rkdb As New regKasseService.rkdb() With {
           .paket_nr = "1",
           .ts_erstellung = Now,
           .Items = New Object() {registrierungKasse}
        }

        ' It carries the same session and credentials as the other requests, so it only succeeds
        ' after a login.
        Dim request As New regKasseService.rkdbRequest() With {
            .id = Me.SessionID,
            .art_uebermittlung = regKasseService.art_uebermittlung.P,
            .benid = Me.BenutzerIdentifaktion,
            .tid = Me.TeilnehmerIdentifaktion,
            .Item = rkdb
        }

        Return request
    End Function
    'Belegprufung
    Private Function BelegpruefungRequest(maschinenlesbarenCode As String) As rkdbRequest
        'b) Belegpruefung: belegpruefung(beleg, kundeninfo, satznr)
        'beleg: Maschinenlesbaren Code
        'kundeninfo: Kundeninformation
        'satznr: 1
        Dim belegpruefung As New regKasseService.belegpruefung() With {
           .beleg = maschinenlesbarenCode,
           .kundeninfo = "Talsavik IntraSell EasyKassa",
           .satznr = "1"
       }

        ' It wraps exactly one belegpruefung record carrying the machine-readable code exactly as
        ' passed in.
        Dim rkdb As New regKasseService.rkdb() With {
          .paket_nr = "1",
          .ts_erstellung = Now,
          .Items = New Object() {belegpruefung}
       }

        Dim request As New regKasseService.rkdbRequest() With {
           .id = Me.SessionID,
           .art_uebermittlung = regKasseService.art_uebermittlung.P,
           .benid = Me.BenutzerIdentifaktion,
           .tid = Me.TeilnehmerIdentifaktion,
           .Item = rkdb
       }

        Return request
    End Function
    'Startbeleg 
    Private Function StartbelegRequest() As rkdbRequest

        Dim zertifikatssnr As New regKasseService.zertifikatsseriennummer With {
           .Value = Me.Zertifikat_SerienNummer_HEX,
           .hex = True,
           .hexSpecified = True
        }

        ' A registrierung_ggs record with empty kundeninfo, packaged like the other builders with
        ' paket_nr and satznr "1".
        Dim registrierungGGS As New regKasseService.registrierung_ggs() With {
            .kundeninfo = "",
           .satznr = "1"
       }
        Dim rkdb As New regKasseService.rkdb() With {
          .paket_nr = "1",
          .ts_erstellung = Now,
          .Items = New Object() {registrierungGGS}
       }

        ' It uses the same session and credentials as the other builders.
        Dim request As New regKasseService.rkdbRequest() With {
           .id = Me.SessionID,
           .art_uebermittlung = regKasseService.art_uebermittlung.P,
           .benid = Me.BenutzerIdentifaktion,
           .tid = Me.TeilnehmerIdentifaktion,
           .Item = rkdb
       }

        Return request
    End Function

End Class
