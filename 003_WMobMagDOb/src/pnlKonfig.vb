' Lets the user edit three configuration values: they are loaded from BazaKonfigCE when the panel
' is built and written back by AzurKonfig. The confirm and cancel buttons only raise BaraIzlez
' with Potvrda or Kraj, so saving happens only when the owner calls AzurKonfig. Focus moves
' between the fields through the SlednaKontrola and PrethodnaKontrola overrides.
Option Strict Off
Option Explicit On


Public Class pnlKonfig
    Inherits OpstPanel

    Private bIzlezenStatus As frmGlavna.IzlezniStatusi
    Private bVoForma As OpstForm

    Public Delegate Sub BaraIzlezEventHandler(ByVal IzlStatus As frmGlavna.IzlezniStatusi)
    Public Event BaraIzlez As BaraIzlezEventHandler

    Dim txtKojP As OpstParLblTxtOgrEden
    Dim txtMakStrana As OpstParLblTxtOgrEden
    Dim txtLibPecat As OpstParLblTxtOgrEden

    Private WithEvents cmdPotvrdi As OpstButtonLok
    Private WithEvents cmdIzlez As OpstButtonLok


    Public Sub New(ByVal VoForma As OpstForm)
        MyBase.New()
        InitializeComponent()
        bVoForma = VoForma

        DrugoInic()

    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub


    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        
        Me.Text = "frmDokStav"
                
    End Sub

    Private Sub DrugoInic()

        txtKojP = New OpstParLblTxtOgrEden(Me, 140, 10, 30, ziNaz.ResNasi.Daj("printer-e-p") + ":", "EP")
        txtMakStrana = New OpstParLblTxtOgrEden(Me, 140, 35, 30, ziNaz.ResNasi.Daj("mak-strana-d-n") + ":", "DN")
        txtLibPecat = New OpstParLblTxtOgrEden(Me, 140, 60, 30, ziNaz.ResNasi.Daj("metod-pec") + ":", "12")

        cmdPotvrdi = New OpstButtonLok(Me, 5, 190, 110, 30, "k-potvrdi")
        cmdIzlez = New OpstButtonLok(Me, 120, 190, 110, 30, "k-ponisti-izlez")

        ' One handler serves all three fields, so each field selects its whole text on focus.
        AddHandler txtKojP.GotFocus, AddressOf Selekt_GotFocus
        AddHandler txtMakStrana.GotFocus, AddressOf Selekt_GotFocus
        AddHandler txtLibPecat.GotFocus, AddressOf Selekt_GotFocus

        InicBroevi()


    End Sub

    Private Sub InicBroevi()
        Dim Konfig As BazaKonfigCE.KonfigPolinja

        ' Konfig is filled by ZemiStr before its three fields are copied into the text boxes.
        BazaKonfigCE.ZemiStr(Konfig)

        txtKojP.Text = Konfig.KojP
        txtMakStrana.Text = Konfig.MakStrana
        txtLibPecat.Text = Konfig.LibPecat

    End Sub

    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property

    ''' <summary>
    ''' When the panel itself gets focus, focus moves to the cancel button.
    ''' </summary>
    Private Sub pnlIzberiDok_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        cmdIzlez.Focus()
    End Sub

   
    Private Sub cmdPotvrdi_Kliknat() Handles cmdPotvrdi.Kliknat

        CistoPotvrdi()

    End Sub

    Private Sub cmdIzlez_Kliknat() Handles cmdIzlez.Kliknat
    
        CistoPonisti()

    End Sub

    
    Private Sub CistoPotvrdi()

        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Potvrda)

    End Sub


    Private Sub CistoPonisti()

        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Kraj)

    End Sub

    ''' <summary>
    ''' Empty fields get defaults before saving, and the defaults are also written back into the
    ''' text boxes; only txtLibPecat is trimmed, so "  " there becomes "1", while a single space in
    ''' txtKojP is not empty and is saved as it is.
    ''' </summary>
    Sub AzurKonfig()

        Dim Konfig As BazaKonfigCE.KonfigPolinja

        If txtKojP.Text = "" Then txtKojP.Text = "E"
        If txtMakStrana.Text = "" Then txtMakStrana.Text = "N"
        If txtLibPecat.Text.Trim = "" Then txtLibPecat.Text = "1"

        Konfig.KojP = txtKojP.Text
        Konfig.MakStrana = txtMakStrana.Text
        Konfig.LibPecat = txtLibPecat.Text.Trim

        BazaKonfigCE.IzmeniKonfig(Konfig)


    End Sub


    Private Sub Selekt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        ' CType throws InvalidCastException if the sender is not a TextBox.
        Dim UnikasenText As Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)

        UnikasenText.SelectAll()

    End Sub


    Public Overrides Function SlednaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control

        Dim SlednaKont As System.Windows.Forms.Control = Nothing

        ' Forward chain: txtKojP goes to txtMakStrana, then to cmdPotvrdi; any other control
        ' returns Nothing without moving focus.
        If Kontrola Is txtKojP Then
            SlednaKont = txtMakStrana
        ElseIf Kontrola Is txtMakStrana Then
            SlednaKont = cmdPotvrdi
        Else
            Return Nothing
        End If

        SlednaKont.Focus()

        Return SlednaKont
    End Function

    Public Overrides Function PrethodnaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim PrevKontrola As System.Windows.Forms.Control = Nothing

        ' These are the same pairs that SlednaKontrola uses, walked in reverse.
        If Kontrola Is txtMakStrana Then
            PrevKontrola = txtKojP
        ElseIf Kontrola Is cmdPotvrdi Then
            PrevKontrola = txtMakStrana
        Else
            Return Nothing
        End If

        PrevKontrola.Focus()

        Return PrevKontrola
    End Function

End Class
