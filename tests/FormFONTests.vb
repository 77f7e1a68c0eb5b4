<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Opens FormFON as the host does, against the MariaDB of stubs/mariadb.sh.
''' </summary>
Public Class FormFONTests
    Implements IDisposable

    Private ReadOnly Settings As New ClassSettings
    Private ReadOnly Forms As New List(Of Form)

    Sub New()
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

    Shared Function Box(form As Form, name As String) As Control
        Return form.Controls.Find(name, True)(0)
    End Function

    ''' <summary>
    ''' Runs action and returns the text of the message box that it shows, which a timer closes;
    ''' Nothing where none shows.
    ''' </summary>
    Shared Function MessageOf(action As Action) As String
        Dim text As String = Nothing
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       Dim shown = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                                       If shown Is Nothing Then Return
                                       text = shown.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(shown)
                                       shown.Close()
                                   End Sub
            timer.Start()
            action()
        End Using
        Return text
    End Function

    Sub Dispose() Implements IDisposable.Dispose
        Forms.ForEach(Sub(f) f.Dispose())
    End Sub

    <Fact>
    Sub OpenShowsTheKasseDataFromTheDatabase()
        Dim form As FormFON = Nothing
        Assert.Null(MessageOf(Sub() form = Open()))
        Assert.Equal("KASSE01", Box(form, "TextBoxKassaId").Text)
        Assert.Equal("q1n3Xo9rXW0ZmC1Yk6TjJ8y2c2ZlU3cCeMKA0Y2UjZQ=", Box(form, "txtAES").Text)
        Assert.Equal("75bcd15", Box(form, "txtZertifikatHEX").Text)
        Assert.StartsWith("_R1-AT1_KASSE01_1_", Box(form, "TextBoxBelegpruefung").Text)
        Assert.NotNull(CType(Box(form, "PictureBox1"), PictureBox).BackgroundImage)
    End Sub

    <Fact>
    Sub OpenWithACertificateSerialThatIsNoNumberShowsTheErrorAndStillOpens()
        SetVar("REG_KASSE_ZERTIFIKAT", "keine Zahl")
        Dim form As FormFON = Nothing
        Assert.Contains("format", MessageOf(Sub() form = Open()))
        Assert.True(form.Visible)
        Assert.Equal("KASSE01", Box(form, "TextBoxKassaId").Text)
    End Sub

    <Fact>
    Sub OpenWithoutAStartReceiptLeavesItsBoxAsItWas()
        SetVar("REG_KASSE_STARTBELEG_MASCHINENLESBARENCODE_PAR10", Nothing)
        Assert.Equal("", Box(Open(), "TextBoxBelegpruefung").Text)
    End Sub

End Class
