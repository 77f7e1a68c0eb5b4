<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormFON
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnRegSE = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtTeilnehmerID = New System.Windows.Forms.TextBox()
        Me.txtBenutzerID = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtZertifikatHEX = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnLogout = New System.Windows.Forms.Button()
        Me.btnLogin = New System.Windows.Forms.Button()
        Me.btnRegKA = New System.Windows.Forms.Button()
        Me.btnRegSTBEL = New System.Windows.Forms.Button()
        Me.txtPIN = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtSessionID = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnRegMOBEL = New System.Windows.Forms.Button()
        Me.txtAES = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBoxLogin = New System.Windows.Forms.GroupBox()
        Me.GroupBoxKassa = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBoxBelegpruefung = New System.Windows.Forms.TextBox()
        Me.LabelKassaId = New System.Windows.Forms.Label()
        Me.TextBoxKassaId = New System.Windows.Forms.TextBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxLogin.SuspendLayout()
        Me.GroupBoxKassa.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnRegSE
        '
        Me.btnRegSE.Location = New System.Drawing.Point(566, 29)
        Me.btnRegSE.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnRegSE.Name = "btnRegSE"
        Me.btnRegSE.Size = New System.Drawing.Size(126, 89)
        Me.btnRegSE.TabIndex = 0
        Me.btnRegSE.Text = "Registriere Signatureinheit"
        Me.btnRegSE.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 32)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(108, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Teilnehmer ID"
        '
        'txtTeilnehmerID
        '
        Me.txtTeilnehmerID.Location = New System.Drawing.Point(191, 27)
        Me.txtTeilnehmerID.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtTeilnehmerID.Name = "txtTeilnehmerID"
        Me.txtTeilnehmerID.Size = New System.Drawing.Size(202, 26)
        Me.txtTeilnehmerID.TabIndex = 2
        Me.txtTeilnehmerID.Text = "Ihre FON TeilnehmerID"
        '
        'txtBenutzerID
        '
        Me.txtBenutzerID.Location = New System.Drawing.Point(191, 67)
        Me.txtBenutzerID.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtBenutzerID.Name = "txtBenutzerID"
        Me.txtBenutzerID.Size = New System.Drawing.Size(202, 26)
        Me.txtBenutzerID.TabIndex = 4
        Me.txtBenutzerID.Text = "Ihre FON BenutzerID"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 72)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(95, 20)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Benutzer ID"
        '
        'txtZertifikatHEX
        '
        Me.txtZertifikatHEX.Location = New System.Drawing.Point(191, 29)
        Me.txtZertifikatHEX.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtZertifikatHEX.Name = "txtZertifikatHEX"
        Me.txtZertifikatHEX.Size = New System.Drawing.Size(367, 26)
        Me.txtZertifikatHEX.TabIndex = 6
        Me.txtZertifikatHEX.Text = "Zertifikat SerienNr HEX"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 34)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(109, 20)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Zertifikat HEX"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(187, 60)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 20)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Bsp: " & ChrW(&H200E) & "67F8295C"
        '
        'btnLogout
        '
        Me.btnLogout.Location = New System.Drawing.Point(566, 27)
        Me.btnLogout.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnLogout.Name = "btnLogout"
        Me.btnLogout.Size = New System.Drawing.Size(126, 89)
        Me.btnLogout.TabIndex = 8
        Me.btnLogout.Text = "Abmelden"
        Me.btnLogout.UseVisualStyleBackColor = True
        '
        'btnLogin
        '
        Me.btnLogin.Location = New System.Drawing.Point(432, 27)
        Me.btnLogin.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnLogin.Name = "btnLogin"
        Me.btnLogin.Size = New System.Drawing.Size(126, 89)
        Me.btnLogin.TabIndex = 9
        Me.btnLogin.Text = "Anmelden"
        Me.btnLogin.UseVisualStyleBackColor = True
        '
        'btnRegKA
        '
        Me.btnRegKA.Location = New System.Drawing.Point(566, 135)
        Me.btnRegKA.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnRegKA.Name = "btnRegKA"
        Me.btnRegKA.Size = New System.Drawing.Size(126, 86)
        Me.btnRegKA.TabIndex = 10
        Me.btnRegKA.Text = "Registriere Kasse"
        Me.btnRegKA.UseVisualStyleBackColor = True
        '
        'btnRegSTBEL
        '
        Me.btnRegSTBEL.Location = New System.Drawing.Point(432, 303)
        Me.btnRegSTBEL.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnRegSTBEL.Name = "btnRegSTBEL"
        Me.btnRegSTBEL.Size = New System.Drawing.Size(126, 89)
        Me.btnRegSTBEL.TabIndex = 11
        Me.btnRegSTBEL.Text = "Registriere Startbeleg"
        Me.btnRegSTBEL.UseVisualStyleBackColor = True
        '
        'txtPIN
        '
        Me.txtPIN.Location = New System.Drawing.Point(191, 107)
        Me.txtPIN.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtPIN.Name = "txtPIN"
        Me.txtPIN.Size = New System.Drawing.Size(202, 26)
        Me.txtPIN.TabIndex = 13
        Me.txtPIN.Text = "Ihre FON PIN"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 112)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(35, 20)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "PIN"
        '
        'txtSessionID
        '
        Me.txtSessionID.Enabled = False
        Me.txtSessionID.Location = New System.Drawing.Point(191, 145)
        Me.txtSessionID.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtSessionID.Name = "txtSessionID"
        Me.txtSessionID.Size = New System.Drawing.Size(501, 26)
        Me.txtSessionID.TabIndex = 15
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 150)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(83, 20)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "SessionID"
        '
        'btnRegMOBEL
        '
        Me.btnRegMOBEL.Location = New System.Drawing.Point(566, 303)
        Me.btnRegMOBEL.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnRegMOBEL.Name = "btnRegMOBEL"
        Me.btnRegMOBEL.Size = New System.Drawing.Size(126, 89)
        Me.btnRegMOBEL.TabIndex = 16
        Me.btnRegMOBEL.Text = "Registriere Monatsbeleg"
        Me.btnRegMOBEL.UseVisualStyleBackColor = True
        '
        'txtAES
        '
        Me.txtAES.Location = New System.Drawing.Point(191, 171)
        Me.txtAES.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtAES.Multiline = True
        Me.txtAES.Name = "txtAES"
        Me.txtAES.Size = New System.Drawing.Size(367, 50)
        Me.txtAES.TabIndex = 18
        Me.txtAES.Text = "AES_KEY_PLACEHOLDER"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(7, 176)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(42, 20)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "AES"
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackgroundImage = Global.IntraSell_Finanzonline_Plugin.My.Resources.Resources.BMF
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox1.Location = New System.Drawing.Point(730, 31)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(178, 66)
        Me.PictureBox1.TabIndex = 19
        Me.PictureBox1.TabStop = False
        '
        'GroupBoxLogin
        '
        Me.GroupBoxLogin.Controls.Add(Me.Label1)
        Me.GroupBoxLogin.Controls.Add(Me.txtTeilnehmerID)
        Me.GroupBoxLogin.Controls.Add(Me.Label2)
        Me.GroupBoxLogin.Controls.Add(Me.txtBenutzerID)
        Me.GroupBoxLogin.Controls.Add(Me.btnLogout)
        Me.GroupBoxLogin.Controls.Add(Me.txtSessionID)
        Me.GroupBoxLogin.Controls.Add(Me.btnLogin)
        Me.GroupBoxLogin.Controls.Add(Me.Label6)
        Me.GroupBoxLogin.Controls.Add(Me.Label5)
        Me.GroupBoxLogin.Controls.Add(Me.txtPIN)
        Me.GroupBoxLogin.Location = New System.Drawing.Point(24, 12)
        Me.GroupBoxLogin.Name = "GroupBoxLogin"
        Me.GroupBoxLogin.Size = New System.Drawing.Size(699, 185)
        Me.GroupBoxLogin.TabIndex = 20
        Me.GroupBoxLogin.TabStop = False
        Me.GroupBoxLogin.Text = "Zugang Finanzonline für WebService"
        '
        'GroupBoxKassa
        '
        Me.GroupBoxKassa.Controls.Add(Me.Label7)
        Me.GroupBoxKassa.Controls.Add(Me.TextBoxBelegpruefung)
        Me.GroupBoxKassa.Controls.Add(Me.LabelKassaId)
        Me.GroupBoxKassa.Controls.Add(Me.TextBoxKassaId)
        Me.GroupBoxKassa.Controls.Add(Me.Label3)
        Me.GroupBoxKassa.Controls.Add(Me.btnRegSE)
        Me.GroupBoxKassa.Controls.Add(Me.txtZertifikatHEX)
        Me.GroupBoxKassa.Controls.Add(Me.txtAES)
        Me.GroupBoxKassa.Controls.Add(Me.Label4)
        Me.GroupBoxKassa.Controls.Add(Me.Label8)
        Me.GroupBoxKassa.Controls.Add(Me.btnRegKA)
        Me.GroupBoxKassa.Controls.Add(Me.btnRegMOBEL)
        Me.GroupBoxKassa.Controls.Add(Me.btnRegSTBEL)
        Me.GroupBoxKassa.Location = New System.Drawing.Point(24, 223)
        Me.GroupBoxKassa.Name = "GroupBoxKassa"
        Me.GroupBoxKassa.Size = New System.Drawing.Size(699, 401)
        Me.GroupBoxKassa.TabIndex = 21
        Me.GroupBoxKassa.TabStop = False
        Me.GroupBoxKassa.Text = "Registrierkasse Daten"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 308)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(114, 20)
        Me.Label7.TabIndex = 21
        Me.Label7.Text = "Belegpruefung"
        '
        'TextBoxBelegpruefung
        '
        Me.TextBoxBelegpruefung.Location = New System.Drawing.Point(191, 303)
        Me.TextBoxBelegpruefung.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TextBoxBelegpruefung.Multiline = True
        Me.TextBoxBelegpruefung.Name = "TextBoxBelegpruefung"
        Me.TextBoxBelegpruefung.Size = New System.Drawing.Size(233, 89)
        Me.TextBoxBelegpruefung.TabIndex = 22
        '
        'LabelKassaId
        '
        Me.LabelKassaId.AutoSize = True
        Me.LabelKassaId.Location = New System.Drawing.Point(7, 140)
        Me.LabelKassaId.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelKassaId.Name = "LabelKassaId"
        Me.LabelKassaId.Size = New System.Drawing.Size(67, 20)
        Me.LabelKassaId.TabIndex = 19
        Me.LabelKassaId.Text = "KassaId"
        '
        'TextBoxKassaId
        '
        Me.TextBoxKassaId.Location = New System.Drawing.Point(191, 135)
        Me.TextBoxKassaId.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TextBoxKassaId.Name = "TextBoxKassaId"
        Me.TextBoxKassaId.Size = New System.Drawing.Size(367, 26)
        Me.TextBoxKassaId.TabIndex = 20
        Me.TextBoxKassaId.Text = "Kassa1"
        '
        'FormFON
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(921, 634)
        Me.Controls.Add(Me.GroupBoxKassa)
        Me.Controls.Add(Me.GroupBoxLogin)
        Me.Controls.Add(Me.PictureBox1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "FormFON"
        Me.Text = "IntraSell RK, Vers. 2025.06.14"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxLogin.ResumeLayout(False)
        Me.GroupBoxLogin.PerformLayout()
        Me.GroupBoxKassa.ResumeLayout(False)
        Me.GroupBoxKassa.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnRegSE As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents txtTeilnehmerID As TextBox
    Friend WithEvents txtBenutzerID As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents txtZertifikatHEX As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents btnLogout As Button
    Friend WithEvents btnLogin As Button
    Friend WithEvents btnRegKA As Button
    Friend WithEvents btnRegSTBEL As Button
    Friend WithEvents txtPIN As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents txtSessionID As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents btnRegMOBEL As Button
    Friend WithEvents txtAES As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents GroupBoxLogin As GroupBox
    Friend WithEvents GroupBoxKassa As GroupBox
    Friend WithEvents LabelKassaId As Label
    Friend WithEvents TextBoxKassaId As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents TextBoxBelegpruefung As TextBox
End Class
