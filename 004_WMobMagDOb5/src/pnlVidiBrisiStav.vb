''' <summary>
''' Shows one selected article line, with its code, name, unit and barcode read-only, and lets the
''' user change its quantity and, depending on configuration flags, its package count and alternate
''' quantity. The constructor stores the item and owner form, then DrugoInic builds only the
''' controls the flags allow and fills them from the item. Confirm checks the quantity against
''' OptZal when ProvOptZal is "D", then raises BaraIzlez. Delete raises TrebaDaSeBrise. Kolic,
''' Paketi, AltKolic and BrisiStav expose the results to the caller. Quantity is kept in step with
''' packages through wImaKomerc and with the alternate quantity through a per-article factor.
''' </summary>
Public Class pnlVidiBrisiStav

    Private bIzlezenStatus As frmGlavna.IzlezniStatusi

	Public Sub New(ByVal VoForma As OpstForm, ByVal Izbrana1Stavka As BazaKatartCE.ArtPolinja)
        MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
        IzbranaStavka = Izbrana1Stavka
        bVoForma = VoForma
        ' Must run after IzbranaStavka is assigned, because DrugoInic calls NapolniPolinja, which
        ' reads the item's fields.
        DrugoInic()
    End Sub

    Private WithEvents cmdNaKraj As OpstButtonLok
    Private WithEvents cmdBrisi As OpstButtonLok
    Private txtSifArt As OpstParLblTxt
    Private txtImeArt As OpstParLblTxt
    Private txtEdMera As OpstParLblTxt
    Private WithEvents txtTezina As OpstParLblTxt
    Private txtBarKod As OpstParLblTxt
    Private WithEvents txtPaketi As OpstParLblTxt
    Private WithEvents txtAltKolic As OpstParLblTxt
    Private bVoForma As OpstForm
    ''' <summary>
    ''' Only the delete button sets this, and nothing here clears it again.
    ''' </summary>
    Private bTrebaDaSeBrise As Boolean = False
    Private IzbranaStavka As BazaKatartCE.ArtPolinja

    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)
    Public Event TrebaDaSeBrise(ByVal bTrebaDaSeBrise As Boolean)

    ''' <summary>
    ''' Upper limit for the quantity when ProvOptZal is "D". With the default of 1, any quantity
    ''' above 1 is refused unless the caller sets OptZal first.
    ''' </summary>
    Private wOptZal As Decimal = 1
    ''' <summary>
    ''' Quantity per package. It is loaded only when PrikPaketiZaImaKomerc is "D", and stays 0
    ''' otherwise.
    ''' </summary>
    Private wImaKomerc As Decimal

    Private Sub DrugoInic()


        txtSifArt = New OpstParLblTxt(Me, 54, 2, CInt(Monitor.Spro * 4.5), "k-artikl")
        txtSifArt.ReadOnly = True

        txtImeArt = New OpstParLblTxt(Me, 54, 25, CInt(Monitor.Spro * 8.5), "k-ime")
        ' Doubling the height and making the box multiline lets a long article name wrap over two
        ' rows.
        txtImeArt.Height += txtSifArt.Height
        txtImeArt.Multiline = True
        txtImeArt.ReadOnly = True


        txtEdMera = New OpstParLblTxt(Me, 54, 75, CInt(Monitor.Spro * 2.5), "k-edm")
        txtEdMera.ReadOnly = True
        txtBarKod = New OpstParLblTxt(Me, 54, 100, CInt(Monitor.Spro * 8), "k-barkod")
        txtBarKod.ReadOnly = True


        ' When alternate units are on, the alternate box takes the 125 row and the quantity box
        ' moves down to 160.
        If modPrv.Kgr_AltKolic = "D" Then
            txtAltKolic = New OpstParLblTxt(Me, 54, 125, CInt(Monitor.Spro * 6), "k-broevi")
            txtAltKolic.Font = New System.Drawing.Font(txtAltKolic.Font.Name, 16, FontStyle.Regular)

            txtTezina = New OpstParLblTxt(Me, 54, 160, CInt(Monitor.Spro * 6), "k-krt-kolic")
        Else
            txtTezina = New OpstParLblTxt(Me, 54, 125, CInt(Monitor.Spro * 6), "k-krt-kolic")
        End If

        txtTezina.Font = New System.Drawing.Font(txtTezina.Font.Name, 16, FontStyle.Regular)
        ' Enlarges the quantity box height by 40%, so a height of 20 becomes 28, to fit the
        ' 16-point font.
        txtTezina.Size = New Size(txtTezina.Width, Convert.ToInt32(txtTezina.Height * 1.4))

        If modPrv.PrikPaketiZaImaKomerc = "D" Then
            ' With alternate units on, the quantity box holds the 160 slot, so the package box sits
            ' beside the unit of measure.
            If modPrv.Kgr_AltKolic = "D" Then
                txtPaketi = New OpstParLblTxt(Me, 160, 75, CInt(Monitor.Spro * 3.5), "k-krt-paket", 110)
            Else
                txtPaketi = New OpstParLblTxt(Me, 54, 160, CInt(Monitor.Spro * 6), "k-krt-paket")
            End If
            txtPaketi.Font = New System.Drawing.Font(txtPaketi.Font.Name, 16, FontStyle.Regular)
        End If

        ' Runs after every text box exists but before the buttons. txtPaketi and txtAltKolic exist
        ' only under their flags, so the fill repeats the same checks.
        NapolniPolinja()

        cmdNaKraj = New OpstButtonLok(Me, 70, 201, 75, 45, "k-potvrdi")
        cmdBrisi = New OpstButtonLok(Me, 155, 201, 75, 45, "k-cmdbrisi")
    End Sub

    Private Sub NapolniPolinja()
        txtSifArt.Text = IzbranaStavka.Sifra_Art
        txtImeArt.Text = IzbranaStavka.ImeArt
        txtEdMera.Text = IzbranaStavka.EdMera
        txtBarKod.Text = IzbranaStavka.Nom

        If modPrv.PrikPaketiZaImaKomerc = "D" Then
            ' The factor is set before the package text because assigning txtPaketi.Text fires
            ' txtPaketi_TextChanged, which overwrites the quantity. The quantity line below then
            ' restores the stored value.
            wImaKomerc = IzbranaStavka.ImaKomerc
            txtPaketi.Text = IzbranaStavka.Paketi.ToString
        End If

        txtTezina.Text = IzbranaStavka.Tezina.ToString

        If modPrv.Kgr_AltKolic = "D" Then
            txtAltKolic.Text = IzbranaStavka.AltKolic.ToString
        End If
    End Sub

    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property

    Private Sub cmdNaKraj_Kliknat() Handles cmdNaKraj.Kliknat
        If modPrv.ProvOptZal = "D" Then
            ' A zero limit refuses every quantity. For example, with OptZal 5, a quantity of 7
            ' shows the message and returns focus to the quantity box.
            If wOptZal = 0 OrElse wOptZal < Konv.ObjVoDec(txtTezina.Text) Then
                Msg.Kazi("k-nedoz_kolic", "", False)
                txtTezina.Focus()
                Exit Sub
            End If
        End If
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Nazad)

    End Sub

    Private Sub cmdBrisi_Kliknat() Handles cmdBrisi.Kliknat
        bTrebaDaSeBrise = True
        RaiseEvent TrebaDaSeBrise(bTrebaDaSeBrise)
    End Sub

    Public ReadOnly Property BrisiStav As Boolean
        Get
            Return bTrebaDaSeBrise
        End Get
    End Property

    Public WriteOnly Property EdnaStavka As BazaKatartCE.ArtPolinja
        Set(ByVal value As BazaKatartCE.ArtPolinja)
            IzbranaStavka = value
        End Set
    End Property

#Region "Kontroli"
    ''' <summary>
    ''' Backward order: quantity goes to the alternate box or to Delete, alternate goes to Confirm,
    ''' Confirm goes to quantity, and Delete goes to Confirm. Any other control, including
    ''' txtPaketi, returns Nothing and focus stays where it is.
    ''' </summary>
    Public Overrides Function PrethodnaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim Prethodna As Control = Nothing
        If (Kontrola Is Me.txtTezina) Then
            'prvo... kolichina... (pa altkolic... pa Brisi)
            If modPrv.Kgr_AltKolic = "D" Then
                Prethodna = txtAltKolic
            Else
                Prethodna = cmdBrisi
            End If
        ElseIf (Kontrola Is Me.txtAltKolic) Then
            'altkolic (i pa kray...)
            Prethodna = cmdNaKraj
        ElseIf (Kontrola Is Me.cmdNaKraj) Then
            Prethodna = txtTezina
        ElseIf (Kontrola Is Me.cmdBrisi) Then
            Prethodna = cmdNaKraj
        Else
            Prethodna = Nothing
            Return Nothing
        End If

        Prethodna.Focus()
        Return Prethodna
    End Function

    ''' <summary>
    ''' Forward order: quantity goes to Confirm, alternate goes to quantity, packages go to Confirm,
    ''' Confirm goes to Delete, and Delete goes to quantity. Unlisted controls return Nothing
    ''' without moving focus.
    ''' </summary>
    Public Overrides Function SlednaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim slednata As Control = Nothing

        If (Kontrola Is Me.txtTezina) Then
            'tezina pa naKraj/zacuvaj
            slednata = cmdNaKraj
        ElseIf (Kontrola Is Me.txtAltKolic) Then
            If modPrv.Kgr_AltKolic = "D" Then
                slednata = txtTezina
            Else
                slednata = cmdNaKraj
            End If
        ElseIf (Kontrola Is Me.txtPaketi) Then
            slednata = cmdNaKraj
        ElseIf (Kontrola Is Me.cmdNaKraj) Then
            slednata = cmdBrisi
        ElseIf (Kontrola Is Me.cmdBrisi) Then
            slednata = txtTezina
        Else
            'Nepredvidena Kontrola
            slednata = Nothing
            Return Nothing
        End If


        slednata.Focus()
        Return slednata
    End Function

    Private Sub pnlVidiBrisiStav_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        ' Initial focus follows this priority: packages, then alternate quantity, then quantity.
        ' SelectAll lets the first keystroke replace the old value.
        If modPrv.PrikPaketiZaImaKomerc = "D" Then
            txtPaketi.Focus() : txtPaketi.SelectAll()
        ElseIf modPrv.Kgr_AltKolic = "D" Then
            txtAltKolic.Focus() : txtAltKolic.SelectAll()
        Else
            txtTezina.Focus() : txtTezina.SelectAll()
        End If
    End Sub

    Private Sub txtPaketi_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPaketi.TextChanged
        ' Every edit to packages recomputes the quantity. For example, 3 packages × wImaKomerc 12
        ' gives 36.
        txtTezina.Text = Konv.ObjVoStr(Konv.ObjVoDec(txtPaketi.Text) * wImaKomerc)
    End Sub

    Private Sub txtKolic_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTezina.Validated
        Dim Ima As Decimal
        If modPrv.Kgr_AltKolic = "D" And Not (txtSifArt.Text = "") Then
            ' The conversion runs only when the lookup succeeds, and the Ima > 0 check avoids
            ' dividing by zero. For example, quantity 24 with Ima 6 gives alternate quantity 4.
            If BazaKatArt.ZemiKolkuDrg(txtSifArt.Text, Ima) Then
                If Ima > 0 Then
                    txtAltKolic.Text = (Konv.TxtVoDec(txtTezina.Text) / Ima).ToString
                End If
            End If
        End If
    End Sub

    Private Sub txtAltKolic_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAltKolic.Validated
        Dim Ima As Decimal
        If modPrv.Kgr_AltKolic = "D" And Not (txtSifArt.Text = "") Then
            If BazaKatArt.ZemiKolkuDrg(txtSifArt.Text, Ima) Then
                If Ima > 0 Then
                    ' This is the reverse of the quantity conversion. For example, alternate
                    ' quantity 4 × Ima 6 gives quantity 24.
                    txtTezina.Text = (Konv.TxtVoDec(txtAltKolic.Text) * Ima).ToString
                End If
            End If
        End If
    End Sub

    Public ReadOnly Property Kolic As Decimal
        Get
            ' Read from the box text at call time, so it returns whatever the user last typed or
            ' the conversions last wrote.
            Return Konv.TxtVoDec(txtTezina.Text)
        End Get
    End Property

    Public ReadOnly Property Paketi As Decimal
        Get
            Return Konv.TxtVoDec(txtPaketi.Text)
        End Get
    End Property

    Public ReadOnly Property AltKolic As Decimal
        Get
            Return Konv.TxtVoDec(txtAltKolic.Text)
        End Get
    End Property

    ''' <summary>
    ''' Sets the upper limit that cmdNaKraj_Kliknat compares against. The caller must set it before
    ''' confirming.
    ''' </summary>
    Public Property OptZal() As Decimal
        Get
            Return wOptZal
        End Get
        Set(ByVal Value As Decimal)
            wOptZal = Value
        End Set
    End Property

#End Region


End Class
