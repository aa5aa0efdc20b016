''' <summary>
''' A panel for finding one stored document. The user enters an org unit, a document type and a
''' number, or picks a document from a list of recent ones, and the panel looks it up through
''' BazaDokr.ProveriDokr. A successful lookup fills bImaDok, bStavkiDok and bSitePolinjaDok and
''' shows the document's date, salesman and partner. Those fields then decide the caption of the
''' exit button and whether BaraIzlez asks the form to go forward or back. The owner reads the
''' loaded items and header fields through StavkiDokSite and SitePolinjaDok.
''' </summary>
Public Class pnlOeDokBr

    Private WithEvents cmdBaraj As OpstButtonLok
    Private WithEvents cmdIzlezi As OpstButtonLok


    Private PorakaAzurLok As JaviPor
    Private PorakaAzurServer As JaviPor
    Private PorakaPec As JaviPor
    Private bIzlezenStatus As frmGlavna.IzlezniStatusi

    Private bVoForma As frmOeDokBr

    Private WithEvents txtDenovi As OpstParLblTxt
    Private WithEvents txtOrgEd As OpstParLblTxt
    Private WithEvents txtSifraDok As OpstParLblTxt
    Private WithEvents txtBrojDok As OpstParLblTxt


    ''' <summary>
    ''' True only after the latest lookup found a document. It is reset to False at the start of
    ''' every lookup, so a failed search never leaves the previous result in place.
    ''' </summary>
    Private bImaDok As Boolean
    ''' <summary>
    ''' The items and header fields of the last found document, or Nothing when no document is
    ''' loaded.
    ''' </summary>
    Private bStavkiDok As BazaDokr.ZaStavr()
    Private bSitePolinjaDok As BazaDokr.DokrPolinja

    Private WithEvents cmdPrikaziDok As OpstButtonLok

    Private pnlRaboti As pnlStatus

    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)
    Private lblKomerc As OpstLbl
    Private lblKomint As OpstLbl
    Private lblDatumVnes As OpstLbl

    ''' <summary>
    ''' Passed unchanged to BazaDokr.ProveriDokr on every lookup.
    ''' </summary>
    Private bOpcDrziKonekcija As Boolean

    Sub New(ByVal VoForma As frmOeDokBr, ByVal wOpcDrziKonekcija As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        bOpcDrziKonekcija = wOpcDrziKonekcija

        ' Add any initialization after the InitializeComponent() call.
        bVoForma = VoForma
        ' The extra controls are created after InitializeComponent, so they are added on top of
        ' the designer's layout.
        DrugoInic()
    End Sub

    ''' <summary>
    ''' Creates the controls at fixed pixel positions, with rows 23 pixels apart starting at Y=10,
    ''' and then rearranges some of them. The order matters: cmdPrikaziDok is sized from txtOrgEd
    ''' and txtBrojDok, then txtBrojDok is moved under that button, and only then are the three
    ''' labels stacked under txtBrojDok's new Bottom.
    ''' </summary>
    Private Sub DrugoInic()
        Dim cY As Integer

        cY = 10
        txtDenovi = New OpstParLblTxt(Me, 190, cY, 40, ResNasi.Daj("nazad-denovi"))
        txtDenovi.lblPole.Location = New Point(140, cY)
        ' Default look-back period of 7 days, which IzberiDok passes to frmSiteDok.
        txtDenovi.Text = "7"


        txtOrgEd = New OpstParLblTxt(Me, 72, cY + 23, 50, ResNasi.Daj("krt-org-ed") + ":")
        txtSifraDok = New OpstParLblTxt(Me, 72, cY + 46, 50, ResNasi.Daj("tip-dok") + ":")
        txtBrojDok = New OpstParLblTxt(Me, 72, cY + 69, 50, ResNasi.Daj("broj-dok") + ":")

        lblDatumVnes = New OpstLbl(Me, 72, cY + 100, 150, "")

        lblKomerc = New OpstLbl(Me, 72, cY + 123, 150, "")
        lblKomint = New OpstLbl(Me, 72, cY + 146, 150, "")
        With lblKomint
            .Height = .Height * 2
        End With

        cmdBaraj = New OpstButtonLok(Me, 10, 205, 105, 35, "k-baraj")
        cmdIzlezi = New OpstButtonLok(Me, 130, 205, 105, 35, "")

        bImaDok = False
        ' bImaDok is False here, so the exit button starts with the "k-izlez" caption.
        NaslovKopceIzlez()
        PorakaAzurLok = New JaviPor(JaviPor.OpasNivo.AzurLokalnaBaza, Me, JaviPor.JaviDodOpc.Nisto)
        PorakaAzurServer = New JaviPor(JaviPor.OpasNivo.AzurNaServer, Me, JaviPor.JaviDodOpc.Nisto)
        PorakaPec = New JaviPor(JaviPor.OpasNivo.Pecatenje, Me, JaviPor.JaviDodOpc.Nisto)

        txtOrgEd.Text = BazaKonfigCE.TekOpcii.Sifra_OE_Pak
        txtSifraDok.Text = "1"

        cmdPrikaziDok = New OpstButtonLok(Me, 1, 1, 50, 50, "k-prikazi-dok")

        With cmdPrikaziDok
            .Location = New Point(txtOrgEd.Right + 10, txtOrgEd.Top)
            ' The button spans from the top of txtOrgEd to the bottom of txtBrojDok, and stretches
            ' to 5 pixels short of the right edge of the primary screen's working area.
            .Height = txtBrojDok.Bottom - txtOrgEd.Top
            .Width = Screen.PrimaryScreen.WorkingArea.Width - .Left - 5
            .BackColor = Color.LightGreen
        End With

        pnlRaboti = New pnlStatus(ResNasi.Daj("zemam-dok"))
        Me.Controls.Add(pnlRaboti)
        With pnlRaboti
            ' The busy panel stays hidden until JaviRaboti(True) shows it.
            .Visible = False
        End With
        With txtBrojDok
            ' Overlaps the button's bottom by 5 pixels and narrows the field so it ends 10 pixels
            ' left of the button.
            .Location = New Point(2, cmdPrikaziDok.Bottom - 5)
            .Width = cmdPrikaziDok.Left - .Left - 10
        End With

        lblDatumVnes.Top = txtBrojDok.Bottom + 5
        lblKomerc.Top = lblDatumVnes.Bottom + 1
        lblKomint.Top = lblKomerc.Bottom + 1

    End Sub

    ''' <summary>
    ''' Moves focus forward in the cycle txtOrgEd, txtSifraDok, txtBrojDok, cmdBaraj, cmdIzlezi and
    ''' back to txtOrgEd, and returns the focused control. For any other control, such as txtDenovi
    ''' or cmdPrikaziDok, it returns Nothing and focus does not move.
    ''' </summary>
    Public Overloads Overrides Function SlednaKontrola(ByVal Kontrola As Windows.Forms.Control) As Windows.Forms.Control
        Dim Vrati As Windows.Forms.Control

        Vrati = Nothing

        If Kontrola Is txtOrgEd Then
            Vrati = txtSifraDok
        ElseIf Kontrola Is txtSifraDok Then
            Vrati = txtBrojDok
        ElseIf Kontrola Is txtBrojDok Then
            Vrati = cmdBaraj
        ElseIf Kontrola Is cmdBaraj Then
            Vrati = cmdIzlezi
        ElseIf Kontrola Is cmdIzlezi Then
            Vrati = txtOrgEd
        End If

        If Not Vrati Is Nothing Then
            Vrati.Focus()
            SlednaKontrola = Vrati
        End If

    End Function
    ''' <summary>
    ''' The reverse of the SlednaKontrola cycle. For example, txtOrgEd goes back to cmdIzlezi, and a
    ''' control outside the cycle gives Nothing.
    ''' </summary>
    Public Overloads Overrides Function PrethodnaKontrola(ByVal Kontrola As Windows.Forms.Control) As Windows.Forms.Control
        Dim VratiKontrola As Windows.Forms.Control

        PrethodnaKontrola = Nothing
        VratiKontrola = Nothing
        If Kontrola Is txtOrgEd Then
            VratiKontrola = cmdIzlezi
        ElseIf Kontrola Is txtSifraDok Then
            VratiKontrola = txtOrgEd
        ElseIf Kontrola Is txtBrojDok Then
            VratiKontrola = txtSifraDok
        ElseIf Kontrola Is cmdBaraj Then
            VratiKontrola = txtBrojDok
        ElseIf Kontrola Is cmdIzlezi Then
            VratiKontrola = cmdBaraj
        End If

        If Not VratiKontrola Is Nothing Then
            VratiKontrola.Focus()
            PrethodnaKontrola = VratiKontrola
        End If
    End Function

    Private Enum KoiSkoknaOd
        Nekade
        BrzArt
        Kolic
        Pakuv
        Rabat
    End Enum

    Private Enum NapredNazad
        Napred
        Nazad
    End Enum


    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            IzlStatus = bIzlezenStatus
        End Get
    End Property

    Private Sub cmdBaraj_Kliknat() Handles cmdBaraj.Kliknat
        CistoBarajDok(True)
    End Sub

    ''' <summary>
    ''' Both buttons are disabled while the lookup runs so it cannot be started twice. The JaviPor
    ''' flag only controls the busy panel; IzberiDok passes False. The key is built from the three
    ''' text boxes, and earlier results and labels are cleared before the query.
    ''' </summary>
    Private Sub CistoBarajDok(ByVal JaviPor As Boolean)
        cmdBaraj.Enabled = False
        cmdIzlezi.Enabled = False

        If JaviPor Then
            JaviRaboti(True)
        End If

        Dim KlucDokTek As BazaDokr.KlucDokr
        With KlucDokTek
            .Sifra_Oe = Konv.TxtVoInt(txtOrgEd.Text)
            .Sifra_Dok = Konv.TxtVoInt(txtSifraDok.Text)
            .Broj_Dok = Konv.TxtVoInt(txtBrojDok.Text)
        End With

        bImaDok = False
        bStavkiDok = Nothing
        bSitePolinjaDok = Nothing
        Dim DaliIma As Boolean

        lblKomerc.Text = ""
        lblDatumVnes.Text = ""
        lblKomint.Text = ""


        Dim DokrPol As BazaDokr.DokrPolinja
        Dim StavD As BazaDokr.ZaStavr()
        ' Returns whether the document exists. When it returns True, StavD and DokrPol are read as
        ' that document's items and header fields.
        DaliIma = BazaDokr.ProveriDokr(KlucDokTek, StavD, DokrPol, bOpcDrziKonekcija)

        If DaliIma Then
            lblKomerc.Text = "Komerc:" & DokrPol.Sifra_pat
            ' When the document has no supplier code, the label shows the org unit name instead.
            If DokrPol.Sifra_Kup <> "" Then
                lblKomint.Text = ResNasi.Daj("dobav") & ":" & DokrPol.Sifra_Kup & " " & DokrPol.ImeKup
            Else
                lblKomint.Text = " OE: " & DokrPol.ImeOrged

            End If

            lblDatumVnes.Text = DokrPol.datum_vnes.ToString


            bImaDok = True
            bStavkiDok = StavD
            bSitePolinjaDok = DokrPol
            ' Kept so that IzberiDok can name the supplier when the list comes back empty.
            TekKomint = DokrPol.Sifra_Kup

        End If
        ' After success, focus goes to the continue button; after failure, it goes back to
        ' txtOrgEd so the key can be typed again.
        NaslovKopceIzlez()
        cmdBaraj.Enabled = True
        cmdIzlezi.Enabled = True
        If bImaDok Then
            cmdIzlezi.Focus()
        Else
            txtOrgEd.Focus()
        End If
        If JaviPor Then
            JaviRaboti(False)
        End If


    End Sub

    Public Sub SiteReadOnly(ByVal DaliReadOnly As Boolean)
    End Sub

    Public ReadOnly Property ImaDok() As Boolean
        Get
            ImaDok = bImaDok
        End Get
    End Property

    Private Sub NaslovKopceIzlez()
        If bImaDok Then
            ' "k-natamu" is used when a document is loaded, "k-izlez" otherwise.
            cmdIzlezi.StaviNaslov("k-natamu")
        Else
            cmdIzlezi.StaviNaslov("k-izlez")

        End If
    End Sub
    Public Sub FokusPrv()
        txtOrgEd.Focus()
    End Sub

    ''' <summary>
    ''' Asks the form to go forward only when a document is loaded; otherwise it asks to go back.
    ''' </summary>
    Private Sub cmdIzlezi_Kliknat() Handles cmdIzlezi.Kliknat
        If bImaDok Then
            RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Napred)
        Else
            RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Nazad)
        End If
    End Sub

    Public ReadOnly Property StavkiDokSite() As BazaDokr.ZaStavr()
        Get
            StavkiDokSite = bStavkiDok
        End Get
    End Property

    Public ReadOnly Property SitePolinjaDok() As BazaDokr.DokrPolinja
        Get
            SitePolinjaDok = bSitePolinjaDok
        End Get
    End Property


    ''' <summary>
    ''' Selects the whole value on focus so that typing replaces it. The sender is converted to
    ''' TextBox.
    ''' </summary>
    Private Sub txt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOrgEd.GotFocus, txtBrojDok.GotFocus, txtSifraDok.GotFocus
        Dim TekstKontr As TextBox
        TekstKontr = sender
        TekstKontr.SelectAll()
    End Sub

    Private Sub cmdPrikaziDok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrikaziDok.Click
        ' Disabled while the list dialog is open so a second click cannot open another one.
        cmdPrikaziDok.Enabled = False
        IzberiDok()
        cmdPrikaziDok.Enabled = True
    End Sub

    ''' <summary>
    ''' The busy panel covers only the construction of frmSiteDok, which receives the day count, the
    ''' org unit and the document type. If the form has any items, it is shown modally, the chosen
    ''' key is copied into the text boxes, and CistoBarajDok reruns the lookup without the busy
    ''' panel. Otherwise a "nema-dok" message is shown. The form is disposed on both paths.
    ''' </summary>
    Private Sub IzberiDok()
        Dim PomFrm As frmSiteDok
        Dim IzbrBroj As Integer
        Dim IzbrSifra As Integer

        IzbrBroj = 0
        IzbrSifra = 0
        Dim PomOE As Integer = 0

        PomOE = Konv.ObjVoInt(txtOrgEd.Text)

        IzbrSifra = Konv.ObjVoInt(txtSifraDok.Text)
        JaviRaboti(True)
        PomFrm = New frmSiteDok("k-prikazi-dok", Konv.ObjVoInt(txtDenovi.Text), PomOE, IzbrSifra)
        JaviRaboti(False)

        If PomFrm.BrStavki > 0 Then
            PomFrm.ShowDialog()
            txtOrgEd.Text = PomFrm.Sifra_OE
            txtBrojDok.Text = PomFrm.Broj_Dok
            txtSifraDok.Text = PomFrm.Sifra_Dok

            CistoBarajDok(False)
        Else
            Dim Naslov As String = ResNasi.Daj("nema-dok")
            Dim Pod As String = ""

            ' The supplier suffix appears only when an earlier successful lookup set TekKomint to
            ' a non-empty code.
            If TekKomint <> "" Then
                Pod = " (" & ResNasi.Daj("dobav") & ":" & TekKomint & ")"
            End If
            Msg.Kazi(Naslov, Pod, True)

        End If
        PomFrm.Dispose()

    End Sub

    ''' <summary>
    ''' Shows or hides the busy panel and changes its z-order to match. Application.DoEvents lets
    ''' the change paint before the caller's blocking work begins.
    ''' </summary>
    Private Sub JaviRaboti(ByVal Vidliv As Boolean)
        If Vidliv Then
            pnlRaboti.Visible = True
            pnlRaboti.BringToFront()
        Else
            pnlRaboti.Visible = False
            pnlRaboti.SendToBack()
        End If
        Application.DoEvents()
    End Sub

End Class
