''' <summary>
''' A configuration panel for three settings. It loads their current values into three text fields
''' through BazaKonfigCE.ZemiStr when it is built. Its two buttons only raise BaraIzlez, with
''' Potvrda to confirm or Kraj to cancel. Writing the values back is left to the public AzurKonfig,
''' which fills blanks with defaults before calling BazaKonfigCE.IzmeniKonfig. SlednaKontrola and
''' PrethodnaKontrola move focus along the chain txtKojP, txtMakStrana, cmdPotvrdi.
''' </summary>
Public Class pnlKonfig

    Private bIzlezenStatus As frmGlavna.IzlezniStatusi
    Private bVoForma As OpstForm

    Private txtKojP As OpstParLblTxtOgrEden
    Private txtMakStrana As OpstParLblTxtOgrEden
    Private txtLibPecat As OpstParLblTxtOgrEden
    Private WithEvents cmdPotvrdi As OpstButtonLok
    Private WithEvents cmdIzlez As OpstButtonLok


    Public Delegate Sub BaraIzlezEventHandler(ByVal IzlStatus As frmGlavna.IzlezniStatusi)
    Public Event BaraIzlez As BaraIzlezEventHandler

    Public Sub New(ByVal VoForma As OpstForm)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        bVoForma = VoForma
        DrugoInic()
    End Sub

    Private Sub DrugoInic()

        txtKojP = New OpstParLblTxtOgrEden(Me, 140, 10, 30, ResNasi.Daj("printer-e-p") & ":", "EP")
        txtMakStrana = New OpstParLblTxtOgrEden(Me, 140, 35, 30, ResNasi.Daj("mak-strana-d-n") & ":", "DN")
        txtLibPecat = New OpstParLblTxtOgrEden(Me, 140, 60, 30, ResNasi.Daj("metod-pec") & ":", "12")

        cmdPotvrdi = New OpstButtonLok(Me, 5, 190, 110, 30, "k-potvrdi")
        cmdIzlez = New OpstButtonLok(Me, 120, 190, 110, 30, "k-ponisti-izlez")

        ' Each field selects all of its text on focus, so typing replaces the loaded value instead
        ' of appending to it.
        AddHandler txtKojP.GotFocus, AddressOf Selekt_GotFocus
        AddHandler txtMakStrana.GotFocus, AddressOf Selekt_GotFocus
        AddHandler txtLibPecat.GotFocus, AddressOf Selekt_GotFocus
        ' This must run after the three fields are created, because it writes straight into their
        ' Text.
        InicBroevi()
    End Sub

    Private Sub InicBroevi()
        Dim MagKonf As BazaKonfigCE.KonfigPolinja

        ' ZemiStr is handed MagKonf to fill, and its three fields then seed the text boxes one to
        ' one.
        BazaKonfigCE.ZemiStr(MagKonf)
        txtKojP.Text = MagKonf.KojP
        txtMakStrana.Text = MagKonf.MakStrana
        txtLibPecat.Text = MagKonf.LibPecat

    End Sub


    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property

    ''' <summary>
    ''' When the panel itself receives focus, focus goes to the exit button.
    ''' </summary>
    Private Sub pnlIzberiDok_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        cmdIzlez.Focus()
    End Sub

    Private Sub cmdPotvrdi_Kliknat() Handles cmdPotvrdi.Kliknat
        CistoPotvrdi()
    End Sub

    Private Sub cmdIzlez_Kliknat() Handles cmdIzlez.Kliknat
        CistoPonisti()
    End Sub

    ''' <summary>
    ''' Neither confirm nor cancel saves anything; the listener decides what to do with the status.
    ''' </summary>
    Private Sub CistoPotvrdi()
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Potvrda)
    End Sub
    Private Sub CistoPonisti()
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Kraj)
    End Sub


    Public Sub AzurKonfig()
        Dim MagKonf As BazaKonfigCE.KonfigPolinja

        ' Only an exactly empty KojP or MakStrana gets a default, so a value of spaces is stored
        ' unchanged. LibPecat is trimmed first, so "  " becomes "1".
        If txtKojP.Text = "" Then txtKojP.Text = "E"
        If txtMakStrana.Text = "" Then txtMakStrana.Text = "N"
        If txtLibPecat.Text.Trim = "" Then txtLibPecat.Text = "1"

        MagKonf.KojP = txtKojP.Text
        MagKonf.MakStrana = txtMakStrana.Text
        MagKonf.LibPecat = txtLibPecat.Text.Trim
        BazaKonfigCE.IzmeniKonfig(MagKonf)

    End Sub

    Private Sub Selekt_GotFocus(ByVal sender As Object, ByVal e As EventArgs)
        Dim T As TextBox

        ' The cast assumes that each control wired to this handler sends a TextBox as sender.
        T = sender
        T.SelectAll()
    End Sub

    ''' <summary>
    ''' Any control outside the chain, such as txtLibPecat or cmdIzlez, returns Nothing and leaves
    ''' focus where it is.
    ''' </summary>
    Public Overrides Function SlednaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim TekKontr As System.Windows.Forms.Control = Nothing

        If Kontrola Is txtKojP Then
            TekKontr = txtMakStrana
        ElseIf Kontrola Is txtMakStrana Then
            TekKontr = cmdPotvrdi
        Else
            Return Nothing
        End If
        TekKontr.Focus()
        Return TekKontr
    End Function

    ''' <summary>
    ''' This walks the same chain backwards, and txtKojP is its start, so it returns Nothing there.
    ''' </summary>
    Public Overrides Function PrethodnaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim TekKontr As System.Windows.Forms.Control = Nothing


        If Kontrola Is cmdPotvrdi Then
            TekKontr = txtMakStrana
        ElseIf Kontrola Is txtMakStrana Then
            TekKontr = txtKojP
        Else
            Return Nothing
        End If
        TekKontr.Focus()
        Return TekKontr
    End Function

End Class
