''' <summary>
''' Lets the user pick an article in a quick-article box and then leave the panel with one of two
''' exit statuses. The owning form is stored and handed to the article box when it is built. The
''' parent hears the outcome through BaraIzlez and can read the same status later through IzlStatus,
''' with the trimmed article text available from OdbranArtikl. cmdNaKraj reports Nazad and keeps the
''' typed text, while cmdIzlez clears the text before it reports Kraj, so OdbranArtikl is empty
''' after that exit.
''' </summary>
Public Class pnlPoIme
    Inherits OpstPanel
    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)
    Public Event TrebaDaSeBrise(ByVal bTrebaDaSeBrise As Boolean)
    Private bIzlezenStatus As frmGlavna.IzlezniStatusi
    Dim WithEvents cmdNaKraj As OpstButtonLok
    Dim WithEvents cmdIzlez As OpstButtonLok
    Dim txtSifArt, txtImeArt, txtEdMera, txtTezina, txtBarKod As OpstParLblTxt
    Dim bVoForma As OpstForm
    Dim bTrebaDaSeBrise As Boolean = False

    Public Sub New(ByVal VoForma As OpstForm)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        bVoForma = VoForma
        ' Runs after bVoForma is assigned because the article box is created with that form.
        DrugoInic()
    End Sub


    Dim WithEvents txtArt As OpstBrzArt
    Private Sub DrugoInic()
        txtArt = New OpstBrzArt(Me, bVoForma, 60, 1, 65, "k-artikl")
        cmdNaKraj = New OpstButtonLok(Me, 70, 201, 75, 45, "k-potvrdi")
        cmdIzlez = New OpstButtonLok(Me, 155, 201, 75, 45, "k-izlez")
        txtArt.SelectAll()
    End Sub
    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get

    End Property

    Private Sub cmdNaKraj_Kliknat() Handles cmdNaKraj.Kliknat
        ' The status is stored before the event is raised, so a handler that reads IzlStatus
        ' already sees Nazad.
        bIzlezenStatus = frmGlavna.IzlezniStatusi.Nazad
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Nazad)
    End Sub

    Dim bOdbranArtikl As String = ""
    Private Sub cmdIzlez_Kliknat() Handles cmdIzlez.Kliknat
        ' Clearing first means a BaraIzlez handler that reads OdbranArtikl gets an empty string
        ' for the Kraj exit.
        txtArt.Text = ""
        bIzlezenStatus = frmGlavna.IzlezniStatusi.Kraj
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Kraj)
    End Sub

    ''' <summary>
    ''' Backward order: from the article box to cmdNaKraj, and from either button back to the
    ''' article box; for any other control focus stays where it is and Nothing is returned.
    ''' </summary>
    Public Overrides Function PrethodnaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim Kaj As Control = Nothing
        If Kontrola Is txtArt Then
            Kaj = cmdNaKraj
        ElseIf Kontrola Is cmdNaKraj Then
            Kaj = txtArt
        ElseIf Kontrola Is cmdIzlez Then
            Kaj = txtArt
        Else
            Kaj = Nothing
            Return Nothing
        End If
        Kaj.Focus()
        Return Kaj
    End Function

    ''' <summary>
    ''' Forward order cycles article box, cmdNaKraj, cmdIzlez, then back to the article box.
    ''' </summary>
    Public Overrides Function SlednaKontrola(ByVal Kontrola As Control) As Control
        Dim Kaj As Control = Nothing
        If Kontrola Is txtArt Then
            Kaj = cmdNaKraj
        ElseIf Kontrola Is cmdNaKraj Then
            Kaj = cmdIzlez
        ElseIf Kontrola Is cmdIzlez Then
            Kaj = txtArt
        Else
            Kaj = Nothing
            Return Nothing
        End If
        Kaj.Focus()
        Return Kaj
    End Function
    ''' <summary>
    ''' Focus landing on the panel itself is passed to the article box, and its text is selected so
    ''' new typing replaces the old code.
    ''' </summary>
    Private Sub Me_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        txtArt.Focus()
        txtArt.SelectAll()
    End Sub
    Public ReadOnly Property Kolic() As Decimal
        Get
            ' DrugoInic makes no weight box, so no quantity is chosen here.
            If txtTezina Is Nothing Then Return 0
            Return Konv.TxtVoDec(Me.txtTezina.Text)
        End Get
    End Property

    Private Sub txtArt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArt.GotFocus
        txtArt.SelectAll()
    End Sub
    Public ReadOnly Property OdbranArtikl() As String
        Get
            Return txtArt.Text.Trim
        End Get
    End Property
End Class
