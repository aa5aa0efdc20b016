' Builds a panel where the user picks an order source and options before work starts, then reports
' the next step to the owning frmGlavna through the BaraIzlez event. DrugoInic creates every
' control in code and stacks most of them by reading the Bottom of the one placed before. The main
' path is cmdZemiNaracka: it may clear already scanned data, shows frmOeNarBr modally, and on
' success copies the chosen items and header fields into this panel and the form, then raises
' BaraIzlez with Napred. The check boxes are read live by the Online* and OptimBarArt properties,
' and TekKomint follows txtKomint whenever that field is validated.
Option Strict Off
Option Explicit On
Imports System.Drawing

Public Class pnlIzborNar
    Inherits OpstPanel


    Private WithEvents cmdZemiNaracka As OpstButtonLok
    Private WithEvents cmdNapred As OpstButtonLok
    Private WithEvents txtTekOE As OpstParLblTxt
    Private WithEvents txtPrevoznik As OpstBrzPrev
    Private WithEvents txtSifraDok As OpstParLblTxt
    Private WithEvents cmdBrisiDok As OpstButtonLok
    Private WithEvents cmdIzlez As OpstButtonLok
    Private WithEvents chkOnLineDoc As System.Windows.Forms.CheckBox
    Private WithEvents chkOnLineArt As System.Windows.Forms.CheckBox
    Private WithEvents chkOnLineReuse As System.Windows.Forms.CheckBox
    Private WithEvents chkOptimArt As System.Windows.Forms.CheckBox
    Private WithEvents txtKomint As OpstBrzKom

    Private PorakaAzurLok As JaviPor
    Private PorakaAzurServer As JaviPor
    Private PorakaPec As JaviPor

    Public Delegate Sub BaraIzlezEventHandler(ByVal IzlStatus As frmGlavna.IzlezniStatusi)
    Public Event BaraIzlez As BaraIzlezEventHandler

    Private bIzlezenStatus As frmGlavna.IzlezniStatusi
    ''' <summary>
    ''' Owning form; it is used for the scan check, clearing tabs, filling items, the full reset and
    ''' passing on the document code.
    ''' </summary>
    Private bVoForma As frmGlavna
    Private Enum NapredNazad
        Napred = 0
        Nazad = 1
    End Enum
    ''' <summary>
    ''' One-shot switch for focus navigation: while True, the next PrethodnaKontrola or
    ''' SlednaKontrola call does nothing except set it back to False.
    ''' </summary>
    Private bStopSledna As Boolean

    Private Enum KoiSkoknaOd
        Nekade
        BrzArt
        Kolic
        Pakuv
        Rabat
    End Enum

    ''' <summary>
    ''' Set only when the order dialog reports a choice; it is cleared at the start of every
    ''' cmdZemiNaracka click, so a cancelled dialog leaves it False.
    ''' </summary>
    Private bImaNaracka As Boolean
    Private bStavkiNar() As BazaNaracki.StavkiNar
    Private bSitePolinjaNar As BazaNaracki.NarackaPolinja

    Public Sub New(ByVal VoForma As frmGlavna)
        MyBase.New()

        bStopSledna = False

        InitializeComponent()
        bVoForma = VoForma

        DrugoInic()

    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    
    '
    'pnlIzborNar
    '
    Me.Text = ""
						
    End Sub

    Private Sub DrugoInic()

        txtTekOE = New OpstParLblTxt(Me, 80, 5, 40, "k-krt-org-ed")

        ' Display only: the field is disabled and shows the current configured Sifra_OE_Pak.
        txtTekOE.Enabled = False
        txtTekOE.Text = BazaKonfigCE.TekOpcii.Sifra_OE_Pak

        txtKomint = New OpstBrzKom(Me, bVoForma, 80, txtTekOE.lblPole.Bottom + 2, 60, "k-komint", Nothing, Nothing)

        ' One font object is created for the first check box and reused by the other three.
        Dim font2 As Font

        chkOnLineArt = New System.Windows.Forms.CheckBox
        With chkOnLineArt
            .Location = New System.Drawing.Point(1, txtKomint.Bottom + 10)
            .Text = ziNaz.ResNasi.Daj("online-art")
            ' All four option check boxes start checked, so the Online* and OptimBarArt properties
            ' read True until the user clears them.
            .Checked = True

            font2 = New Font(.Font.Name, 11, FontStyle.Regular)
            .Font = font2

            .Size = New Size(230, .Height) 'Set your CheckBox size 
        End With
        Me.Controls.Add(chkOnLineArt)

        chkOnLineDoc = New System.Windows.Forms.CheckBox
        With chkOnLineDoc
            ' Each check box is placed at the Bottom of the previous one, so changing the order of
            ' these blocks changes the layout.
            .Location = New System.Drawing.Point(1, chkOnLineArt.Bottom)
            .Text = ziNaz.ResNasi.Daj("online-doc")
            .Checked = True

            .Font = font2

            .Size = New Size(230, .Height) 'Set your CheckBox size 
        End With
        Me.Controls.Add(chkOnLineDoc)

        chkOnLineReuse = New System.Windows.Forms.CheckBox
        With chkOnLineReuse
            .Location = New System.Drawing.Point(1, chkOnLineDoc.Bottom)
            .Text = ziNaz.ResNasi.Daj("online-reuse")
            .Checked = True

            .Font = font2

            .Size = New Size(230, .Height) 'Set your CheckBox size 
        End With
        Me.Controls.Add(chkOnLineReuse)

        chkOptimArt = New System.Windows.Forms.CheckBox
        With chkOptimArt
            .Location = New System.Drawing.Point(1, chkOnLineReuse.Bottom)
            .Text = ziNaz.ResNasi.Daj("optim-bar-art")
            .Checked = True

            .Font = font2

            .Size = New Size(230, .Height) 'Set your CheckBox size 
        End With
        Me.Controls.Add(chkOptimArt)

        ' These two fields get fixed coordinates and are hidden right away, so the visible layout
        ' is built only from the other controls.
        txtPrevoznik = New OpstBrzPrev(Me, bVoForma, 80, 45, 50, "k-prevoznik")
        txtPrevoznik.Vidliv(False)

        txtSifraDok = New OpstParLblTxt(Me, 80, 205, 40, "k-sif-dok")
        txtSifraDok.Vidliv(False)

        ' The button rows are chained as well: cmdIzlez sits to the right of cmdBrisiDok, and
        ' cmdZemiNaracka plus cmdNapred form a second row 10 pixels lower with the same sizes.
        cmdBrisiDok = New OpstButtonLok(Me, 8, chkOptimArt.Bottom + 10, 122, 35, "k-cmd-brisi")
        cmdBrisiDok.BackColor = Color.LightPink

        cmdIzlez = New OpstButtonLok(Me, cmdBrisiDok.Right + 1, cmdBrisiDok.Top, 100, 35, "k-izlez")
        cmdIzlez.BackColor = System.Drawing.Color.Red

        cmdZemiNaracka = New OpstButtonLok(Me, 8, cmdBrisiDok.Bottom + 10, cmdBrisiDok.Width, cmdBrisiDok.Height, "k-prevz-nar")
        cmdZemiNaracka.BackColor = Color.LightGreen

        cmdNapred = New OpstButtonLok(Me, cmdZemiNaracka.Right + 1, cmdZemiNaracka.Top, cmdIzlez.Width, cmdIzlez.Height, "k-vdesno")


        PorakaAzurLok = New JaviPor(JaviPor.OpasNivo.AzurLokalnaBaza, Me, JaviPor.JaviDodOpc.Nisto)
        PorakaAzurServer = New JaviPor(JaviPor.OpasNivo.AzurNaServer, Me, JaviPor.JaviDodOpc.Nisto)
        PorakaPec = New JaviPor(JaviPor.OpasNivo.Pecatenje, Me, JaviPor.JaviDodOpc.Nisto)

    End Sub

    ''' <summary>
    ''' Clears the document code, the txtKomint code and description, and TekKomint; the chosen
    ''' items and bImaNaracka are kept.
    ''' </summary>
    Public Sub OdPocetok()
        txtSifraDok.Text = ""
        txtKomint.Text = ""
        txtKomint.OpisPole = ""
        TekKomint = ""


    End Sub


    Public Overrides Function PrethodnaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control

        ' On a SymbolMC70 device, or after bStopSledna was set, custom navigation is skipped and
        ' Nothing tells the caller that no control was chosen.
        If bStopSledna OrElse KojUred = KoiUredi.SymbolMC70 Then
            bStopSledna = False
            Return Nothing
        End If

        Dim PrevKontrola As System.Windows.Forms.Control = Nothing

        ' Backward pairs: txtPrevoznik and cmdZemiNaracka go to cmdNapred, and cmdNapred goes to
        ' cmdZemiNaracka; any other control returns Nothing without moving focus.
        If Kontrola Is txtPrevoznik Then
            PrevKontrola = cmdNapred
        ElseIf Kontrola Is cmdZemiNaracka Then
            PrevKontrola = cmdNapred
        ElseIf Kontrola Is cmdNapred Then
            PrevKontrola = cmdZemiNaracka
        Else
            PrevKontrola = Nothing
            Return Nothing
        End If

        PrevKontrola.Focus()

        Return PrevKontrola

    End Function

    Public Overrides Function SlednaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control
        If bStopSledna OrElse KojUred = KoiUredi.SymbolMC70 Then
            bStopSledna = False
            Return Nothing
        End If

        Dim SlednaKont As System.Windows.Forms.Control = Nothing

        ' Forward pairs: txtPrevoznik goes to cmdZemiNaracka, while cmdZemiNaracka and txtKomint
        ' go to cmdNapred; any other control returns Nothing and focus stays where it is.
        If Kontrola Is txtPrevoznik Then
            SlednaKont = cmdZemiNaracka

        ElseIf Kontrola Is cmdZemiNaracka Then
            SlednaKont = cmdNapred

        ElseIf Kontrola Is txtKomint Then
            SlednaKont = cmdNapred

        Else
            SlednaKont = Nothing
            Return Nothing

        End If

        SlednaKont.Focus()

        Return SlednaKont

    End Function

    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property

    Private Sub cmdZemiNaracka_Kliknat() Handles cmdZemiNaracka.Kliknat

        ' The button stays disabled for the whole handler, including the modal dialog, so a
        ' repeated tap cannot open a second dialog.
        cmdZemiNaracka.Enabled = False

        If bVoForma.ImaNestoSkenirano Then

            ' Asks before discarding scanned data, with No as the default; whatever the answer,
            ' the order dialog still opens next.
            If Msg.Pras("k-da-se-ponistat-mer1", "k-da-se-ponistat-mer2", DaNe.Ne) Then
                bVoForma.BrisiTabovi()
            End If

        End If

        bImaNaracka = False
        ' The dialog gets the form's OnlineReuse value and is closed only after its results are
        ' copied.
        Dim rrNar As New frmOeNarBr("k-izbor-naracka", bVoForma.OnlineReuse)
        rrNar.ShowDialog()

        If rrNar.ImaNaracka Then
            bImaNaracka = True

            bStavkiNar = rrNar.StavkiNarSite
            bSitePolinjaNar = rrNar.SitePolinjaNar

            ' The items go to the form before the header fields fill Sifra_Dob and ImeDob, and
            ' BaraIzlez Napred is raised only on this success path.
            bVoForma.NapolniNar(bStavkiNar)

            Sifra_Dob = bSitePolinjaNar.Sifra_Kup
            ImeDob = bSitePolinjaNar.ImeKup

            RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Napred)

        End If

        rrNar.Close()

        cmdZemiNaracka.Enabled = True

    End Sub

    Public ReadOnly Property StavkiNarSite() As BazaNaracki.StavkiNar()
        Get
            Return bStavkiNar
        End Get
    End Property

    Public ReadOnly Property SitePolinjaNar() As BazaNaracki.NarackaPolinja
        Get
            Return bSitePolinjaNar
        End Get
    End Property


    Sub SiteReadOnly(ByVal DaliReadOnly As Boolean)
    End Sub

    Public Sub FokusPrv()
        txtKomint.Focus()
    End Sub

    Public ReadOnly Property ImaNaracka() As Boolean
        Get
            Return bImaNaracka
        End Get
    End Property

    Private Sub cmdNapred_Kliknat() Handles cmdNapred.Kliknat

        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Napred)

    End Sub

    Public ReadOnly Property Prevoznik() As String
        Get
            Return txtPrevoznik.Text
        End Get
    End Property

    Private Sub txtSifraDok_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSifraDok.Validated

        ' Keeps only codes from 1 to 999: "42" stays, while "0" or "1200" clears the field, so
        ' RabotamSoSifraDok receives "".
        Dim SifraDokInt As Integer = Konv.ObjVoInt(txtSifraDok.Text)

        If SifraDokInt < 1 Then txtSifraDok.Text = ""
        If SifraDokInt > 999 Then txtSifraDok.Text = ""

        bVoForma.RabotamSoSifraDok = txtSifraDok.Text.Trim

    End Sub

    Public ReadOnly Property OnlineArt() As Boolean
        Get
            Return chkOnLineArt.Checked
        End Get
    End Property
    Public ReadOnly Property OnlineDoc() As Boolean
        Get
            Return chkOnLineDoc.Checked
        End Get
    End Property
    Public ReadOnly Property OnlineReUse() As Boolean
        Get
            Return chkOnLineReuse.Checked
        End Get
    End Property
    Public ReadOnly Property OptimBarArt() As Boolean
        Get
            Return chkOptimArt.Checked
        End Get
    End Property

    ''' <summary>
    ''' Selecting the whole text on focus lets a new code replace the old one at once.
    ''' </summary>
    Private Sub txtKomint_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKomint.GotFocus

        txtKomint.SelectAll()

    End Sub


    ''' <summary>
    ''' The code half of txtKomint; the order dialog writes the Sifra_Kup value here.
    ''' </summary>
    Public Property Sifra_Dob() As String
        Get
            Return txtKomint.Text
        End Get
        Set(ByVal NovaVred As String)
            txtKomint.Text = NovaVred
        End Set
    End Property


    ''' <summary>
    ''' The description half of txtKomint, filled from ImeKup after an order is chosen.
    ''' </summary>
    Public Property ImeDob() As String
        Get
            Return txtKomint.OpisPole
        End Get
        Set(ByVal NovaVred As String)
            txtKomint.OpisPole = NovaVred
        End Set
    End Property


    Private Sub cmdBrisiDok_Kliknat() Handles cmdBrisiDok.Kliknat

        cmdBrisiDok.Enabled = False

        ' With No as the default, declining only sends focus back to txtKomint, while Yes resets
        ' the whole owning form.
        If Msg.Pras("k-da-se-ponistat-mer1", "k-da-se-ponistat-mer2", DaNe.Ne) Then
            bVoForma.OdPocetok()
        Else
            FokusNeutr()
        End If

        cmdBrisiDok.Enabled = True

    End Sub

    Private Sub FokusNeutr()

        txtKomint.Focus()

    End Sub

    Private Sub txtKomint_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtKomint.KeyUp

        ' Enter, or any key Kopce.EnterE accepts as Enter, moves focus to cmdNapred and marks the
        ' key as handled.
        If e.KeyCode = System.Windows.Forms.Keys.Enter OrElse Kopce.EnterE(e.KeyCode) Then
            e.Handled = True
            cmdNapred.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Keeps TekKomint in step with the field each time it passes validation.
    ''' </summary>
    Private Sub txtKomint_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKomint.Validated

        TekKomint = txtKomint.Text

    End Sub

    Private Sub cmdIzlez_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdIzlez.Click

        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Kraj)

    End Sub
End Class
