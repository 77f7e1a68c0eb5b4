<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Opens FormFON as the host does, against the MariaDB of stubs/mariadb.sh, and presses its buttons
''' against the FinanzOnline stand-in.
''' </summary>
Public Class FormFONTests
    Implements IDisposable

    ''' <summary>
    ''' Settings writes IntraSell.settings beside the test binaries, which is the file ClassSettings
    ''' reads for FormFON. That is how New points the form at the server and database below.
    ''' </summary>
    Private ReadOnly Settings As New ClassSettings
    Private ReadOnly Forms As New List(Of Form)

    ''' <summary>
    ''' One shared server serves every test, listening on a free port that port 0 lets the system
    ''' choose. Its Sessions, Kassen, Receipts and SignatureUnits carry over between tests, so tests
    ''' either read Last() or clear what they check.
    ''' </summary>
    Private Shared ReadOnly Server As New FinanzOnlineServer(0, "TID123", "BEN456", "geheim", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs/localhost.pfx"))

    ''' <summary>
    ''' xUnit builds a new instance for each test, so these writes restore the settings and vars
    ''' before every test, including any var an earlier test changed or deleted.
    ''' </summary>
    Sub New()
        Settings.Write("FinanzOnline_BaseAddress", "https://localhost:" & Server.Port)
        Settings.Write("intrasell_daten_2_ConnectionString", "Server=127.0.0.1;Port=33061;User ID=root;Database=intrasell_daten_2")
        SetVar("REG_KASSE_IDENTIFIKATION", "KASSE01")
        SetVar("REG_KASSE_AES", "q1n3Xo9rXW0ZmC1Yk6TjJ8y2c2ZlU3cCeMKA0Y2UjZQ=")
        SetVar("REG_KASSE_ZERTIFIKAT", "123456789")
        SetVar("REG_KASSE_STARTBELEG_MASCHINENLESBARENCODE_PAR10", "_R1-AT1_KASSE01_1_2026-12-01T09:00:00_0,00_0,00_0,00_0,00_0,00_AAAAAAAAAAA=_75bcd15_S0FTU0UwMQ==_c2lnbmF0dXI=")
        SetVar("REG_KASSE_MONATSBELEG_MASCHINENLESBARENCODE_PAR10", "_R1-AT1_KASSE01_31_2026-12-31T23:59:00_0,00_0,00_0,00_0,00_0,00_AAAAAAAAAAA=_75bcd15_cHJldmlvdXM=_c2lnbmF0dXI=")
    End Sub

    ''' <summary>
    ''' Sets the host's named value, or deletes it where value is Nothing.
    ''' </summary>
    Sub SetVar(name As String, value As String)
        Using connection As New MySqlConnection(Settings.Read("intrasell_daten_2_ConnectionString"))
            connection.Open()
            ' The DELETE always runs, and the INSERT adds a row only when @value is not NULL, so
            ' passing Nothing leaves the name without a value.
            Using command As New MySqlCommand("DELETE FROM vars WHERE name = @name; INSERT INTO vars SELECT @name, @value FROM DUAL WHERE @value IS NOT NULL", connection)
                command.Parameters.AddWithValue("@name", name)
                command.Parameters.AddWithValue("@value", value)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Function Open() As FormFON
        Dim form As New FormFON
        Forms.Add(form)
        form.Show()
        Return form
    End Function

    Function LogIn(pin As String, Optional message As String = Nothing) As FormFON
        Dim form = Open()
        Box(form, "txtTeilnehmerID").Text = "TID123"
        Box(form, "txtBenutzerID").Text = "BEN456"
        Box(form, "txtPIN").Text = pin
        ' Each login also checks its message box: Nothing means no box showed, which is what a
        ' successful login expects.
        Assert.Equal(message, Click(form, "btnLogin"))
        Return form
    End Function

    ''' <summary>
    ''' Presses the button and returns the text of the message box that it shows.
    ''' </summary>
    Shared Function Click(form As Form, button As String) As String
        ' PerformClick runs the click handler synchronously, so a message box it opens blocks here
        ' until MessageOf's timer closes it.
        Return MessageOf(Sub() CType(Box(form, button), Button).PerformClick())
    End Function

    Shared Function Box(form As Form, name As String) As Control
        ' Find searches nested containers too. Indexing the first match throws if no control has
        ' that name.
        Return form.Controls.Find(name, True)(0)
    End Function

    ''' <summary>
    ''' Runs action and returns the text of the message box that it shows, which a timer closes;
    ''' Nothing where none shows.
    ''' </summary>
    Shared Function MessageOf(action As Action) As String
        Dim text As String = Nothing
        ' This is the WinForms timer, whose Tick is dispatched by the message loop. A modal box
        ' runs that loop, so Tick fires while action is blocked inside the box.
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       ' MessageBoxForm and its private field msgbox_text are
                                       ' internal names in Mono's WinForms, so this lookup depends
                                       ' on running under Mono.
                                       Dim shown = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                                       If shown Is Nothing Then Return
                                       ' If several boxes show, each is closed and only the last
                                       ' one's text is kept.
                                       text = shown.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(shown)
                                       shown.Close()
                                   End Sub
            timer.Start()
            action()
        End Using
        Return text
    End Function

    ''' <summary>
    ''' Disposes every form this test opened, so forms do not pile up across tests.
    ''' </summary>
    Sub Dispose() Implements IDisposable.Dispose
        Forms.ForEach(Sub(f) f.Dispose())
    End Sub

    <Fact>
    Sub OpenShowsTheKasseDataFromTheDatabase()
        Dim form As FormFON = Nothing
        ' Opening with the valid vars set in New must show no message box.
        Assert.Null(MessageOf(Sub() form = Open()))
        Assert.Equal("KASSE01", Box(form, "TextBoxKassaId").Text)
        Assert.Equal("q1n3Xo9rXW0ZmC1Yk6TjJ8y2c2ZlU3cCeMKA0Y2UjZQ=", Box(form, "txtAES").Text)
        ' 75bcd15 is the hexadecimal of 123456789, the serial that New stores in
        ' REG_KASSE_ZERTIFIKAT.
        Assert.Equal("75bcd15", Box(form, "txtZertifikatHEX").Text)
        Assert.StartsWith("_R1-AT1_KASSE01_1_", Box(form, "TextBoxBelegpruefung").Text)
        Assert.NotNull(CType(Box(form, "PictureBox1"), PictureBox).BackgroundImage)
    End Sub

    <Fact>
    Sub OpenWithACertificateSerialThatIsNoNumberShowsTheErrorAndStillOpens()
        SetVar("REG_KASSE_ZERTIFIKAT", "keine Zahl")
        Dim form As FormFON = Nothing
        ' A serial that is not a number makes opening show a message containing "format", yet the
        ' form still opens and shows the Kasse id.
        Assert.Contains("format", MessageOf(Sub() form = Open()))
        Assert.True(form.Visible)
        Assert.Equal("KASSE01", Box(form, "TextBoxKassaId").Text)
    End Sub

    <Fact>
    Sub OpenWithoutAStartReceiptLeavesItsBoxAsItWas()
        SetVar("REG_KASSE_STARTBELEG_MASCHINENLESBARENCODE_PAR10", Nothing)
        ' With the start receipt var deleted, the box is expected to stay empty.
        Assert.Equal("", Box(Open(), "TextBoxBelegpruefung").Text)
    End Sub

    <Fact>
    Sub AnmeldenShowsTheSessionEnablesTheRegistrationsAndKeepsTheLoginDetails()
        Dim form = LogIn("geheim")
        Assert.True(Server.Sessions.ContainsKey(Box(form, "txtSessionID").Text))
        Assert.All(RegistrationButtons, Sub(b) Assert.True(Box(form, b).Enabled))
        ' The login details must be saved under these setting keys, spelled as they are here.
        Assert.Equal("TID123/BEN456/geheim", Settings.Read("TeilnehmerIdentifaktion") & "/" & Settings.Read("BenutzerIdentifaktion") & "/" & Settings.Read("PIN"))
        Dim again = Open()
        ' A second form must load the saved details back into its login boxes.
        Assert.Equal({"TID123", "BEN456", "geheim"}, {"txtTeilnehmerID", "txtBenutzerID", "txtPIN"}.Select(Function(b) Box(again, b).Text))
    End Sub

    Private Shared ReadOnly RegistrationButtons As String() = {"btnRegSE", "btnRegKA", "btnRegSTBEL", "btnRegMOBEL"}

    <Fact>
    Sub AnmeldenWithAWrongPinShowsTheResponse()
        ' The server answers rc -4 to a wrong pin, and the form is expected to show that number
        ' and leave the session box empty.
        Assert.Equal("", Box(LogIn("falsch", "Fehler beim Login. Response=-4"), "txtSessionID").Text)
    End Sub

    <Fact>
    Sub AbmeldenEndsTheSession()
        Dim form = LogIn("geheim")
        Dim session = Box(form, "txtSessionID").Text
        Assert.Equal("OK", Click(form, "btnLogout"))
        Assert.Equal("", Box(form, "txtSessionID").Text)
        Assert.All(RegistrationButtons, Sub(b) Assert.False(Box(form, b).Enabled))
        Assert.False(Server.Sessions.ContainsKey(session))
    End Sub

    <Fact>
    Sub RegistriereSignatureinheitSendsTheCertificateSerial()
        Dim form = LogIn("geheim")
        Assert.StartsWith("OK", Click(form, "btnRegSE"))
        Assert.Equal("75bcd15", Server.SignatureUnits.Last())
    End Sub

    <Fact>
    Sub RegistriereKasseSendsTheKasseIdAndKey()
        ' Clearing Kassen first means the assertion can pass only if this click registered KASSE01
        ' again.
        Server.Kassen.Clear()
        Dim form = LogIn("geheim")
        Assert.StartsWith("OK", Click(form, "btnRegKA"))
        Assert.Equal("q1n3Xo9rXW0ZmC1Yk6TjJ8y2c2ZlU3cCeMKA0Y2UjZQ=", Server.Kassen("KASSE01"))
    End Sub

    <Theory>
    <InlineData("btnRegSTBEL", "_R1-AT1_KASSE01_1_")>
    <InlineData("btnRegMOBEL", "_R1-AT1_KASSE01_31_")>
    Sub RegistriereStartbelegAndMonatsbelegSendTheirReceiptCode(button As String, code As String)
        Dim form = LogIn("geheim")
        Assert.StartsWith("OK", Click(form, button))
        Assert.StartsWith(code, Server.Receipts.Last())
        ' The receipt code sent must also be the text in TextBoxBelegpruefung after the click, for
        ' both buttons.
        Assert.Equal(Box(form, "TextBoxBelegpruefung").Text, Server.Receipts.Last())
    End Sub

    <Fact>
    Sub ARegistrationInASessionTheServiceDoesNotKnowShowsTheFault()
        Dim form = LogIn("geheim")
        ' Clearing Sessions makes the server reject the next rkdb request with a SOAP fault. The
        ' form is expected to show FEHLER followed by the fault's text.
        Server.Sessions.Clear()
        Assert.Equal("FEHLER Die Session ist ungültig oder abgelaufen.", Click(form, "btnRegKA"))
    End Sub

End Class
