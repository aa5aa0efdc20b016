' Panel for editing an OrgEd code and the Poc_Broj value of a single document entry (code "1"),
' read from and written to BazaBrDokCE. The constructor builds one OrgEd field and one-element
' document arrays, then InicBroevi fills them from SvojaOrgEd and ZemiStr and remembers the loaded
' code in wOrigSifOe. Confirm and cancel only raise BaraIzlez with Potvrda or Kraj. AzurOeDok,
' when called, replaces all stored records with the edited values and updates modPrv.TekovnaOrgEd.
' SlednaKontrola and PrethodnaKontrola cycle focus through the three inputs.
Partial Public Class pnlOeDok
    Inherits OpstPanel

    ''' <summary>
    ''' OrgEd code as loaded, passed to AzurBrDok1 alongside the edited one; it stays unset if
    ''' InicBroevi found no code.
    ''' </summary>
    Dim wOrigSifOe As String

    Dim bIzlezenStatus As frmGlavna.IzlezniStatusi
    Dim bVoForma As OpstForm

    Dim txtOrgEd As OpstParLblTxt
    Dim txtDok() As OpstParLblTxt 'Textbox za prv dok index = 0, za vtor dok index = 1, ...
    Dim acDokSifra() As String 'index = 0 sifra prv dokument, index = 1 sifra vtor, ...

    Private WithEvents cmdPotvrdi As OpstButtonLok
    Private WithEvents cmdIzlez As OpstButtonLok

    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)

    Public Sub New(ByVal VoForma As OpstForm)
        MyBase.New()

        InitializeComponent()
        bVoForma = VoForma
        DrugoInic()
    End Sub

    Private Sub DrugoInic()
        Dim iW As Integer 'index u nizite, 0 prv, 1 vtor, ...

        txtOrgEd = New OpstParLblTxt(Me, 72, 5, 40, ResNasi.Daj("krt-org-ed") + ":")
        AddHandler txtOrgEd.GotFocus, AddressOf Selekt_GotFocus

        iW = 0
        ' Arrays are sized for index 0 only, so the loop over UBound(txtDok) in InicBroevi runs
        ' once.
        ReDim txtDok(iW)
        ReDim acDokSifra(iW)

        txtDok(0) = New OpstParLblTxt(Me, 72, 40, 40, ResNasi.Daj("posl-br") + ":")
        acDokSifra(0) = "1"

        AddHandler txtDok(0).GotFocus, AddressOf Selekt_GotFocus

        cmdPotvrdi = New OpstButtonLok(Me, 5, 190, 110, 25, "k-potvrdi")
        cmdIzlez = New OpstButtonLok(Me, 120, 190, 110, 25, "k-ponisti-izlez")

        InicBroevi()
    End Sub

    Private Sub NajdiKoor(ByVal iW As Integer, ByRef xKoor As Integer, ByRef yKoor As Integer, ByRef yKoorLbl As Integer)
        Dim iI As Integer 'poizicia na dokumentot 1 za prv dok, 2 za vtor, ...
        Dim iQ As Integer

        iI = iW + 1
        If (iI > 6) Then
            xKoor = 184 : iQ = iI - 6 : yKoorLbl = 145
        Else
            xKoor = 52 : iQ = iI : yKoorLbl = -1
        End If
        yKoor = 30 + 25 * (iQ - 1)

    End Sub

    Private Sub InicBroevi()
        Dim wOrgEd As String
        Dim iW As Integer

        wOrgEd = BazaBrDokCE.SvojaOrgEd()
        ' With no stored code, both fields stay empty and wOrigSifOe stays unset.
        If (wOrgEd = "") Then Exit Sub

        txtOrgEd.Text = wOrgEd
        wOrigSifOe = wOrgEd

        For iW = 0 To UBound(txtDok) Step 1
            InicBrDok1(wOrgEd, acDokSifra(iW), txtDok(iW))
        Next
    End Sub

    Private Sub InicBrDok1(ByVal wSifOe As String, ByVal wSifDok As String, ByVal txtBroj As OpstParLblTxt)
        Dim wSif As String
        Dim wRedica As BazaBrDokCE.BrDokPolinja

        wSif = wSifDok

        ' The row is looked up by the OrgEd code, and a failed lookup shows an empty field.
        If BazaBrDokCE.ZemiStr(wSifOe, wRedica) Then
            txtBroj.Text = wRedica.Poc_Broj.ToString
        Else
            txtBroj.Text = ""
        End If

    End Sub

    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property

    ''' <summary>
    ''' Focus that lands on the panel itself is handed to the cancel button.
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

    Private Sub CistoPotvrdi()
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Potvrda)
    End Sub

    Private Sub CistoPonisti()
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Kraj)
    End Sub

    Public Sub AzurOeDok()
        Dim OrigEd As String

        'OVAA direktno go zema od TextBox vo Panel
        OrigEd = txtOrgEd.Text.Trim
        ' Input that is blank after trimming stops the update before anything is deleted.
        If (OrigEd = "") Then
            MsgBox("Mora da se definira org.edinica")
            Exit Sub
        End If

        ' Deletion must succeed before the new row is written; on failure the method stops and
        ' TekovnaOrgEd keeps its old value.
        If (BazaBrDokCE.BrisiSiteZapisi() = False) Then
            MsgBox("Ne uspeav prvo da gi izbrisam starite broevi")
            Exit Sub
        End If

        'OVAA direktno go zema od TextBox vo Panel
        BazaBrDokCE.AzurBrDok1(wOrigSifOe, OrigEd, txtDok(0).Text, False)

        ' The shared current OrgEd is set only after the deletion succeeded and the write was
        ' issued.
        modPrv.TekovnaOrgEd = OrigEd

    End Sub

    Private Sub Selekt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim wTxt As TextBox

        wTxt = sender
        wTxt.SelectAll()
    End Sub


    ''' <summary>
    ''' Forward order wraps from txtOrgEd to txtDok(0), then to cmdPotvrdi, and back to txtOrgEd.
    ''' Other controls get Nothing, and focus does not move.
    ''' </summary>
    Public Overrides Function SlednaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim wCt As System.Windows.Forms.Control = Nothing

        If (Kontrola Is txtOrgEd) Then
            wCt = txtDok(0)
        ElseIf (Kontrola Is txtDok(0)) Then
            wCt = cmdPotvrdi
        ElseIf (Kontrola Is cmdPotvrdi) Then
            wCt = txtOrgEd
        End If

        If wCt IsNot Nothing Then wCt.Focus()
        Return wCt
    End Function

    ''' <summary>
    ''' Same three-control cycle in reverse, also wrapping.
    ''' </summary>
    Public Overrides Function PrethodnaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim wCt As System.Windows.Forms.Control = Nothing


        If (Kontrola Is txtOrgEd) Then
            wCt = cmdPotvrdi
        ElseIf (Kontrola Is txtDok(0)) Then
            wCt = txtOrgEd
        ElseIf (Kontrola Is cmdPotvrdi) Then
            wCt = txtDok(0)
        End If

        If wCt IsNot Nothing Then wCt.Focus()
        Return wCt
    End Function

End Class
