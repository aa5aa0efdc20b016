''' <summary>
''' A panel that holds one trimmed text value and two navigation buttons. Nazad raises BaraIzlez
''' with Nazad, and Napred raises it with Napred. KontrBr reads or replaces the text, OdPocetok
''' clears it and FokusPrv puts focus on it. SlednaKontrola and PrethodnaKontrola cycle focus around
''' a closed ring of the three controls.
''' </summary>
Public Class pnlKontrBr


    Private WithEvents cmdNazad As OpstButtonLok
    Private WithEvents cmdNapred As OpstButtonLok

    Private WithEvents txtKontrBr As OpstParLblTxt

    Private bIzlezenStatus As frmGlavna.IzlezniStatusi
    Private bVoForma As frmGlavna


    Public Sub New(ByVal VoForma As frmGlavna)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        bVoForma = VoForma
        DrugoInic()
    End Sub

    Private Sub DrugoInic()

        txtKontrBr = New OpstParLblTxt(Me, 72, 53, 100, ResNasi.Daj("kontr-br") & ":")

        cmdNazad = New OpstButtonLok(Me, 50, 205, 90, 35, "k-vlevo")
        cmdNapred = New OpstButtonLok(Me, 140, 205, 90, 35, "k-vdesno")
    End Sub

    ''' <summary>
    ''' The ring runs text field, Nazad, Napred, then back to the text field. An unknown control
    ''' gets Nothing, with no change of focus.
    ''' </summary>
    Public Overrides Function SlednaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim TekKontr As System.Windows.Forms.Control = Nothing

        If Kontrola Is txtKontrBr Then
            TekKontr = cmdNazad
        ElseIf Kontrola Is cmdNazad Then
            TekKontr = cmdNapred
        ElseIf Kontrola Is cmdNapred Then
            TekKontr = txtKontrBr
        Else
            TekKontr = Nothing
            Return Nothing
        End If
        TekKontr.Focus()
        Return TekKontr
    End Function

    ''' <summary>
    ''' This is the same ring reversed, so from the text field focus wraps to Napred.
    ''' </summary>
    Public Overrides Function PrethodnaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim TekKontr As System.Windows.Forms.Control = Nothing
        If Kontrola Is txtKontrBr Then
            TekKontr = cmdNapred
        ElseIf Kontrola Is cmdNapred Then
            TekKontr = cmdNazad
        ElseIf Kontrola Is cmdNazad Then
            TekKontr = txtKontrBr
        Else
            TekKontr = Nothing
            Return Nothing
        End If
        TekKontr.Focus()
        Return TekKontr
    End Function

    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property


    Public Sub SiteReadOnly(ByVal DaliReadOnly As Boolean)
    End Sub

    ''' <summary>
    ''' Focus goes to the text field, the first control in the ring.
    ''' </summary>
    Public Sub FokusPrv()
        txtKontrBr.Focus()
    End Sub

    Private Enum NapredNazad
        Napred
        Nazad
    End Enum


    Private Enum KoiSkoknaOd
        Nekade
        BrzArt
        Kolic
        Pakuv
        Rabat
    End Enum

    Public Delegate Sub BaraIzlezEventHandler(ByVal IzlStatus As frmGlavna.IzlezniStatusi)
    Public Event BaraIzlez As BaraIzlezEventHandler


    Private Sub cmdNazad_Kliknat() Handles cmdNazad.Kliknat
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Nazad)
    End Sub
    Private Sub cmdNapred_Kliknat() Handles cmdNapred.Kliknat
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Napred)
    End Sub
    Public Property KontrBr() As String
        Get
            ' Both directions trim, so setting " 12 " stores "12", and spaces typed by the user
            ' never reach the caller.
            Return txtKontrBr.Text.Trim
        End Get
        Set(ByVal Value As String)
            ' Value must not be Nothing, because calling Trim on it would throw a
            ' NullReferenceException.
            txtKontrBr.Text = Value.Trim
        End Set
    End Property

    Public Sub OdPocetok()
        ' After this call KontrBr returns an empty string.
        txtKontrBr.Text = ""
    End Sub


End Class
