' Settings panel that loads the KojP and MakStrana text fields, the Kom and DaliPakuv check boxes
' and the interface language from BazaKonfigCE, lets the user change them, and writes them back in
' AzurKonfig. The constructor builds the controls in DrugoInic, which then calls InicBroevi to
' fill them and PostaviCombo to select the current Kultura with its flag image. Changing DaliPakuv
' or the language away from the loaded value sets bImaIzmena, so CistoPotvrdi shows a restart
' notice before raising BaraIzlez with Potvrda. Cancel raises Kraj without a notice. AzurKonfig
' also updates the global Kultura before saving.
Partial Public Class pnlKonfig

    Inherits OpstPanel

    Dim bIzlezenStatus As frmGlavna.IzlezniStatusi
    Dim bVoForma As OpstForm

    Dim txtKojP As OpstParLblTxtOgrEden
    Dim txtMakStrana As OpstParLblTxtOgrEden

    Private WithEvents chkKom As OpstCheckBox
    Private WithEvents chkDaliPakuv As OpstCheckBox

    Private WithEvents cmdPotvrdi As OpstButtonLok
    Private WithEvents cmdIzlez As OpstButtonLok

    ''' <summary>
    ''' Set only by the DaliPakuv click and language change handlers, when the value differs from
    ''' the one loaded; CistoPotvrdi uses it to decide whether to show the restart notice.
    ''' </summary>
    Dim bImaIzmena As Boolean = False
    ''' <summary>
    ''' Values captured at load time, the baseline the two change handlers compare against.
    ''' </summary>
    Dim bPrethSost_DaliPakuv As Boolean
    Dim bPrethSost_Jazik As String

    Private WithEvents cbKultura As ComboBox
    Private WithEvents pboxZname As PictureBox

    Private imgLst As ImageList
    ''' <summary>
    ''' True only when all three flag images loaded; when False, pboxZname is never created.
    ''' </summary>
    Dim ImaSliki As Boolean = False


    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)

    Public Sub New(ByVal VoForma As OpstForm)
        MyBase.New()

        InitializeComponent()
        bVoForma = VoForma
        DrugoInic()
    End Sub

    Private Sub DrugoInic()
        txtKojP = New OpstParLblTxtOgrEden(Me, 140, 10, 30, ResNasi.Daj("printer-e-p") + ":", "EP")
        txtMakStrana = New OpstParLblTxtOgrEden(Me, 140, 35, 30, ResNasi.Daj("mak-strana-d-n") + ":", "DN")

        chkKom = New OpstCheckBox(Me, 1, 55, "", 30, False)
        With chkKom
            .Text = ResNasi.Daj("web-sql-kom")
            .Top = txtMakStrana.Bottom + 5
            ' Makes the right edge of the check box sit 20 pixels short of the primary screen's
            ' working width, measured from the panel's left.
            .Width = Screen.PrimaryScreen.WorkingArea.Width - chkKom.Left - 20
            .Enabled = True
        End With

        chkDaliPakuv = New OpstCheckBox(Me, 1, 55, "", 30, False)
        With chkDaliPakuv
            .Text = ResNasi.Daj("dalipakuv")
            .Top = chkKom.Bottom + 5
            .Width = chkKom.Width
        End With

        cbKultura = New ComboBox
        Me.Controls.Add(cbKultura)
        imgLst = New ImageList
        ' Image order must match the combo item order and the codes in KojJazik and
        ' PostaviCombo: 0 = MK, 1 = EN, 2 = AL.
        Try
            With imgLst
                .ImageSize = New System.Drawing.Size(16, 11)
                .Images.Add(New Bitmap(PatekaKonfig + "\mk.png"))
                .Images.Add(New Bitmap(PatekaKonfig + "\gb.png"))
                .Images.Add(New Bitmap(PatekaKonfig + "\al.png"))
            End With
            ImaSliki = True
        Catch ex As Exception
            ImaSliki = False
        End Try
        With cbKultura
            .Location = New Point(chkDaliPakuv.Left, chkDaliPakuv.Bottom + 5)
            .Width = 150
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.Add("Ìàêåäîíñêè")
            .Items.Add("English")
            .Items.Add("Sqip")
        End With
        If (ImaSliki) Then
            pboxZname = New PictureBox
            Me.Controls.Add(pboxZname)
            pboxZname.Size = imgLst.ImageSize
            pboxZname.BackColor = Color.Red
            pboxZname.Location = New Point(cbKultura.Right + 5, cbKultura.Top + 2)
        End If

        cmdPotvrdi = New OpstButtonLok(Me, 5, 190, 110, 30, "k-potvrdi")
        cmdIzlez = New OpstButtonLok(Me, 120, 190, 110, 30, "k-ponisti-izlez")

        AddHandler txtKojP.GotFocus, AddressOf Selekt_GotFocus
        AddHandler txtMakStrana.GotFocus, AddressOf Selekt_GotFocus

        InicBroevi()
    End Sub

    Private Sub InicBroevi()
        Dim wRedica As BazaKonfigCE.KonfigPolinja

        Call BazaKonfigCE.ZemiStr(wRedica)

        txtKojP.Text = wRedica.KojP
        txtMakStrana.Text = wRedica.MakStrana
        ' Any positive Kom counts as checked; zero or a negative value leaves the box unchecked.
        If (wRedica.Kom > 0) Then
            chkKom.CheckState = CheckState.Checked
        Else
            chkKom.CheckState = CheckState.Unchecked
        End If
        ' The box is editable only when the stored configuration has the DaliPakuv field, but its
        ' stored value is still shown either way.
        chkDaliPakuv.Enabled = BazaKonfigCE.ImaPoleDaliPakuv
        If (wRedica.DaliPakuv = "D") Then chkDaliPakuv.Checked = True Else chkDaliPakuv.Checked = False
        ' Baseline for chkDaliPakuv_Click, taken after the stored value is applied.
        bPrethSost_DaliPakuv = chkDaliPakuv.Checked
        PostaviCombo()
    End Sub

    Private Sub PostaviCombo()
        ' Stored before SelectedIndex changes because that assignment fires
        ' cbKultura_SelectedIndexChanged, which compares against this value. With the value
        ' already set, the initial selection of a known code does not set bImaIzmena.
        bPrethSost_Jazik = Kultura
        Select Case Kultura
            Case "MK"
                cbKultura.SelectedIndex = 0 : PostaviZname(0)
            Case "EN"
                cbKultura.SelectedIndex = 1 : PostaviZname(1)
            Case "AL"
                cbKultura.SelectedIndex = 2 : PostaviZname(2)
            ' An unknown code clears both the selection and the flag, and KojJazik will then
            ' report MK.
            Case Else
                cbKultura.SelectedIndex = -1 : PostaviZname(-1)
        End Select
        bPrethSost_Jazik = Kultura

    End Sub

    Private Sub PostaviZname(ByVal Index As Integer)
        ' Errors are swallowed, which covers the case where the images failed to load and
        ' pboxZname was never created.
        Try
            If Index > -1 Then
                Me.pboxZname.Image = Me.imgLst.Images.Item(Index)
            Else
                Me.pboxZname.Image = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property

    Private Sub pnlIzberiDok_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        cmdIzlez.Focus()
    End Sub

    Private Sub cmdPotvrdi_Kliknat() Handles cmdPotvrdi.Kliknat
        CistoPotvrdi()
    End Sub

    Private Sub cmdIzlez_Kliknat() Handles cmdIzlez.Kliknat
        CistoPonisti()
    End Sub

    Private Sub CistoPotvrdi()
        Dim wPora As String
        Dim wPoraZgl As String

        ' The fallback texts apply when the resource lookup returns an empty string.
        If (bImaIzmena) Then
            wPora = ResNasi.Daj("ima-izmena")
            wPoraZgl = ResNasi.Daj("nasl-imaizm")
            If (wPora = "") Then wPora = "Napravivte izmena koja bara restartiranje na aplikacijata"
            If (wPoraZgl = "") Then wPoraZgl = "Izmena"
            MsgBox(wPora, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, wPoraZgl)
        End If

        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Potvrda)
    End Sub

    Private Sub CistoPonisti()
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Kraj)
    End Sub

    Public Sub AzurKonfig()
        Dim wKonfig As BazaKonfigCE.KonfigPolinja

        ' Empty fields are saved as E and N rather than left blank.
        If (txtKojP.Text = "") Then txtKojP.Text = "E"
        If (txtMakStrana.Text = "") Then txtMakStrana.Text = "N"

        wKonfig.KojP = txtKojP.Text
        wKonfig.MakStrana = txtMakStrana.Text
        ' Kom is stored as 1 or 0 and DaliPakuv as D or N, the same encodings InicBroevi reads
        ' back.
        wKonfig.Kom = Konv.ObjVoInt(IIf(chkKom.Checked, 1, 0))
        wKonfig.DaliPakuv = Konv.ObjVoStr(IIf(chkDaliPakuv.Checked, "D", "N"))
        ' The global Kultura is set from the combo before the record is written.
        Kultura = KojJazik()
        wKonfig.Jazik = Kultura
        BazaKonfigCE.IzmeniKonfig(wKonfig)
    End Sub

    Private Function KojJazik() As String
        Dim wJazik As String = "MK"
        ' Indexes 0, 1 and 2 map to MK, EN and AL; no selection (-1) falls back to MK.
        Select Case cbKultura.SelectedIndex
            Case 0 : wJazik = "MK"
            Case 1 : wJazik = "EN"
            Case 2 : wJazik = "AL"
            Case Else : wJazik = "MK"
        End Select
        Return wJazik
    End Function

    Private Sub Selekt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim wTxt As TextBox

        wTxt = sender
        wTxt.SelectAll()
    End Sub


    ''' <summary>
    ''' Moves forward from txtKojP to txtMakStrana and then to cmdPotvrdi, and focuses the target.
    ''' Any other control returns Nothing and leaves focus where it is, so the check boxes and the
    ''' combo are outside this chain.
    ''' </summary>
    Public Overrides Function SlednaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim wCt As System.Windows.Forms.Control = Nothing


        If (Kontrola Is txtKojP) Then
            wCt = txtMakStrana
        ElseIf (Kontrola Is txtMakStrana) Then
            wCt = cmdPotvrdi
        Else
            Return Nothing
        End If

        wCt.Focus()
        Return wCt

    End Function

    ''' <summary>
    ''' Reverse of SlednaKontrola, going from cmdPotvrdi to txtMakStrana and then to txtKojP;
    ''' txtKojP has no predecessor and returns Nothing.
    ''' </summary>
    Public Overrides Function PrethodnaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim wCt As System.Windows.Forms.Control = Nothing


        If (Kontrola Is cmdPotvrdi) Then
            wCt = txtMakStrana
        ElseIf (Kontrola Is txtMakStrana) Then
            wCt = txtKojP
        Else
            Return Nothing
        End If

        wCt.Focus()
        Return wCt
    End Function

    Private Function MozeChk() As Boolean
        Return BazaKonfigCE.ImaPoleKom
    End Function

    Private Sub chkDaliPakuv_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDaliPakuv.Click
        ' Once set, the flag stays True even if the box is toggled back to its original value.
        If (bPrethSost_DaliPakuv <> chkDaliPakuv.Checked) Then bImaIzmena = True
    End Sub

    Private Sub cbKultura_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbKultura.SelectedIndexChanged
        PostaviZname(cbKultura.SelectedIndex)
        ' Compares language codes rather than indexes, so picking the entry that matches the
        ' loaded Kultura does not flag a change.
        If (bPrethSost_Jazik <> KojJazik()) Then bImaIzmena = True
    End Sub
End Class
