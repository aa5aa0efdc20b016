''' <summary>
''' Lets the user pick a record from BazaKomint either by a numeric code or by a name search, then
''' shows the name in the description label and fills the optional balance boxes and a set of
''' read-only attributes from that record. The base class sends every text change to IspSifra, which
''' looks up a digit-leading code directly or opens the pop-up grid of name matches. Validation
''' calls IzlezOdPole, which rewrites a found code in its formatted form, and NajdiPrv takes the
''' first name match. A bar-code scan comes in through ProcitanKod and stays marked in OdBarKod
''' until the next typed key.
''' </summary>
Public Class OpstBrzKom
    Inherits OpstBrzaTugaSifra

    Const KOLKU_PODELODIME As Integer = 3


    ''' <summary>
    ''' Optional boxes for the two balances. StaviPolinja and PrazniPolinja skip a box that is
    ''' Nothing, so the constructor may be given Nothing for either one.
    ''' </summary>
    Private btxtSaldo As TextBox
    Private btxtDosp As TextBox


    ''' <summary>
    ''' Attributes of the last matched record, read through the properties below and filled by
    ''' StaviPolinja.
    ''' </summary>
    Private bAktiven As String
    Private bMozeIsporaka As String
    Private bKojaCena As String
    Private bRok_Dosp As Integer
    Private bUces As Decimal
    Private bSifra_Kup As String
    Private bRok_Dobav As Integer
    Private bPriemPoNar As String
    Private bPriv_Lice As String
    ''' <summary>
    ''' ProcitanKod sets this to "D" and any typed key other than Enter or Tab sets it back to "N",
    ''' so it tells whether the current text came from the scanner.
    ''' </summary>
    Private bOdBarKod As String = "N"

    Public Sub New(ByVal VoContain As OpstPanel, ByVal VoForma As OpstForm, ByVal xKoor As Integer,
                   ByVal yKoor As Integer, ByVal Sirina As Integer, ByVal TextLblPole As String,
                   ByVal txtSaldo As TextBox, ByVal txtDosp As TextBox)
        MyBase.New(VoContain, xKoor, yKoor, Sirina, TextLblPole)
        ' The grid width follows DaliPocketPC: 239 when it is "D", 232 otherwise.
        If DaliPocketPC = "D" Then
            bMojGrid.Width = 239
        Else
            bMojGrid.Width = 232
        End If
        btxtSaldo = txtSaldo
        btxtDosp = txtDosp
        ' Doubles the height of the description label that the base constructor created.
        lblOpisPole.Height *= 2


    End Sub

    ''' <summary>
    ''' The base constructor calls this before this class's constructor body runs, so it uses only
    ''' constants. SmestiVoTxt reads column 0 as the code and column 1 as the name, so Sifra_Kup and
    ''' ImeKupMali must stay first and second. The widths add up to 45+100+55+55 = 255.
    ''' </summary>
    Protected Overrides Sub InicSpecif(ByVal NasRasporedKoloni As System.Windows.Forms.DataGridTableStyle)
        Const wShirKolKom = 45
        NasRasporedKoloni.MappingName = BazaKomint.ImeTabelaVoDataSet
        DodajStilKolona("Sifra_Kup", "k-sifra", wShirKolKom, NasRasporedKoloni)
        DodajStilKolona("ImeKupMali", "k-ime", 100, NasRasporedKoloni)
        DodajStilKolona("AdresaMali", "k-adresa", 6 + 49, NasRasporedKoloni)
        DodajStilKolona("SMestoMali", "k-mesto", 60 - 5, NasRasporedKoloni)

    End Sub

    ''' <summary>
    ''' Runs on every text change. A digit-leading entry is an exact lookup after SrediSifra formats
    ''' it to 6, and the grid stays hidden. Any other entry is a name search, which opens the grid
    ''' only on a trailing space or at least KolkuBrz_Kom trimmed characters. A leading "*" needs at
    ''' least 4 characters and then searches with the second flag False. For example, "*ab" hides
    ''' the grid and "*abc" searches "abc".
    ''' </summary>
    Protected Overrides Sub IspSifra(ByVal wPole As String, ByVal wKolku As Integer)
        ' Cached attributes are cleared first, so a failed or partial entry does not keep those of
        ' an earlier record.
        bAktiven = ""
        bMozeIsporaka = ""
        bRok_Dosp = 0
        bUces = 0
        bSifra_Kup = ""
        bKojaCena = ""
        bRok_Dobav = 0
        bPriemPoNar = ""
        bPriv_Lice = ""


        ' Empty text also removes the data source, so old rows do not come back when the grid is
        ' shown again.
        If wPole = "" Then
            bMojGrid.DataSource = Nothing
            bMojGrid.Visible = False
            Exit Sub
        End If
        If System.Char.IsDigit(System.Convert.ToChar(wPole.Substring(0, 1))) Then
            Dim WSifFormat As String
            Dim RezDaliImaRed As Boolean
            Dim VoIspStr As BazaKomint.KomPolinja
            WSifFormat = SrediSifra(wPole, 6)
            KonekcProvAkt()
            RezDaliImaRed = _
                    BazaKomint.ZemiStr(WSifFormat, False, VoIspStr, Nothing, True)
            bMojGrid.Visible = False
            If Not RezDaliImaRed Then
                PrazniPolinja()
            Else
                StaviPolinja(VoIspStr)
            End If
        Else
            Dim Mojasd As DataSet
            Dim DaliOd0kolku As Boolean
            Dim KolkuDadeno As Integer
            KolkuDadeno = wPole.Trim.Length
            ' A trailing space forces the grid open even below the length threshold, and the space
            ' is trimmed off before the search.
            If wPole.Length > 0 AndAlso wPole.EndsWith(" ") Then
                bMojGrid.Visible = True
                wPole = wPole.Trim
            Else
                If KolkuDadeno >= KolkuBrz_Kom Then
                    bMojGrid.Visible = True
                Else
                    bMojGrid.Visible = False
                End If
            End If
            Mojasd = New DataSet
            DaliOd0kolku = True
            ' KolkuDadeno was measured before the star is removed, so the star counts toward the
            ' 4.
            If bMojGrid.Visible AndAlso wPole.StartsWith("*") Then
                If KolkuDadeno < 4 Then
                    bMojGrid.Visible = False
                Else
                    DaliOd0kolku = False
                    wPole = wPole.Substring(1)
                End If
            End If

            If bMojGrid.Visible Then
                KonekcProvAkt()
                Dim RezBrRedDvizenje As Integer
                If Not bMojGrid.Visible Then
                    RezBrRedDvizenje = _
               BazaKomint.ZemiStr("!W!", DaliOd0kolku, 0, Mojasd, True, Nothing, True)
                Else
                    RezBrRedDvizenje = _
                        BazaKomint.ZemiStr(wPole, DaliOd0kolku, 0, Mojasd, True, Nothing, True)
                End If
                bMojGrid.DataSource = Mojasd.Tables(BazaKomint.ImeTabelaVoDataSet)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Called on validation, and only a digit-leading entry is checked. It is rewritten in its
    ''' 6-wide SrediSifra form, or erased and the fields cleared when no record matches. A name that
    ''' was typed but not picked stays as it is. Assigning Me.Text raises TextChanged, so IspSifra
    ''' runs again for the new value.
    ''' </summary>
    Protected Overrides Sub IzlezOdPole()
        Dim Wpole As String
        Wpole = Me.Text.Trim

        bAktiven = ""
        bMozeIsporaka = ""
        bRok_Dosp = 0
        bUces = 0
        bKojaCena = ""
        bSifra_Kup = ""

        If Wpole = "" Then
            Me.Text = ""
            lblOpisPole.Text = ""
            Exit Sub
        End If
        If System.Char.IsDigit(System.Convert.ToChar(Wpole.Substring(0, 1))) Then
            Dim WSifFormat As String
            Dim RezDaliImaRed As Boolean
            Dim VoIspStr As BazaKomint.KomPolinja
            WSifFormat = SrediSifra(Wpole, 6)
            KonekcProvAkt()
            RezDaliImaRed = _
                    BazaKomint.ZemiStr(WSifFormat, False, VoIspStr, Nothing, True)
            If Not RezDaliImaRed Then
                Me.Text = ""
                PrazniPolinja()
                bImaPodObj = False
            Else
                Me.Text = WSifFormat
                StaviPolinja(VoIspStr)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resolves a typed name to the first matching record without using the grid. Empty or
    ''' digit-leading text is left alone. A "*" followed by at least one character turns the second
    ''' ZemiStr flag off. A negative ZemiStr result means no match and clears the field; otherwise
    ''' element 0 supplies the code and the fields.
    ''' </summary>
    Public Overrides Sub NajdiPrv()
        Dim SoIme As String
        Dim DaliOd0kolku As Boolean
        Dim VoIspStr() As BazaKomint.KomPolinja
        SoIme = Me.Text.Trim
        If SoIme = "" Then
            Exit Sub
        End If
        If System.Char.IsDigit(System.Convert.ToChar(SoIme.Substring(0, 1))) Then
            Exit Sub
        End If
        DaliOd0kolku = True
        If SoIme.StartsWith("*") AndAlso SoIme.Length > 1 Then
            DaliOd0kolku = False
            SoIme = SoIme.Substring(1)
        End If
        KonekcProvAkt()
        If BazaKomint.ZemiStr(SoIme, DaliOd0kolku, 0, VoIspStr, Nothing, True) < 0 Then
            Me.Text = ""
            PrazniPolinja()
            bImaPodObj = False

        Else
            ' Writing the code into Text raises TextChanged, so IspSifra runs again with that
            ' code.
            Me.Text = VoIspStr(0).Sifra_Kup
            StaviPolinja(VoIspStr(0))
            bImaPodObj = False
        End If

    End Sub
    Public ReadOnly Property ImaPodObjekt() As Boolean
        Get
            ImaPodObjekt = bImaPodObj

        End Get
    End Property
    Public ReadOnly Property AktivenLiE() As String
        Get
            AktivenLiE = bAktiven
        End Get
    End Property

    Public ReadOnly Property MozeIsporaka() As String
        Get
            MozeIsporaka = bMozeIsporaka
        End Get
    End Property
    Public ReadOnly Property Rok_Dosp() As Integer
        Get
            Rok_Dosp = bRok_Dosp
        End Get
    End Property

    Public ReadOnly Property Rok_Dobav() As Integer
        Get
            Rok_Dobav = bRok_Dobav
        End Get
    End Property

    Public ReadOnly Property Priv_Lice() As String
        Get
            Priv_Lice = bPriv_Lice
        End Get
    End Property
    Public ReadOnly Property Uces() As Decimal
        Get
            Uces = bUces
        End Get
    End Property

    Public ReadOnly Property KojaCena() As String
        Get
            KojaCena = bKojaCena
        End Get
    End Property

    ''' <summary>
    ''' The name is read back from the label, so it is whatever was last shown there, including a
    ''' name placed by a grid pick.
    ''' </summary>
    Public ReadOnly Property ImeKup() As String
        Get
            ImeKup = Me.lblOpisPole.Text.Trim
        End Get
    End Property

    Public Property PriemPoNar() As String
        Get
            PriemPoNar = bPriemPoNar
        End Get
        Set(ByVal Value As String)
            bPriemPoNar = Value
        End Set
    End Property

    ''' <summary>
    ''' The scanner for the Komint code type is switched on only while this field has focus.
    ''' </summary>
    Private Sub OpstBrzKom_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        MojBarKod.AktBarKodCitac(IfcBarKodUnv.TipNaKod.Komint)
    End Sub

    Private Sub OpstBrzKom_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        MojBarKod.DeAktBarKodCitac(IfcBarKodUnv.TipNaKod.Komint)
    End Sub
    ''' <summary>
    ''' Marks the text as scanned, puts the code in the field (which runs IspSifra through
    ''' TextChanged), then moves to the next control of the panel.
    ''' </summary>
    Public Sub ProcitanKod(ByVal BarKodot As String)
        bOdBarKod = "D"
        Me.Text = BarKodot
        bVoPanel.SlednaKontrola(Me)
    End Sub


    ''' <summary>
    ''' Clears the label, the cached attributes and both optional boxes after a failed lookup.
    ''' </summary>
    Private Sub PrazniPolinja()
        lblOpisPole.Text = ""
        bAktiven = ""
        bMozeIsporaka = ""
        bRok_Dosp = 0
        bUces = 0
        bKojaCena = ""
        bSifra_Kup = ""
        bRok_Dobav = 0
        bPriemPoNar = ""
        If btxtSaldo IsNot Nothing Then
            btxtSaldo.Text = ""
        End If
        If btxtDosp IsNot Nothing Then
            btxtDosp.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Copies a found record into the label, the cached attributes and the boxes. The "0" format
    ''' shows balances as whole numbers, so 1234.56 becomes "1235".
    ''' </summary>
    Private Sub StaviPolinja(ByRef KomStr As BazaKomint.KomPolinja)
        bSifra_Kup = KomStr.Sifra_Kup
        lblOpisPole.Text = KomStr.ImeKup
        Me.bAktiven = KomStr.Aktiven
        Me.bMozeIsporaka = KomStr.MozeIsporaka
        Me.bRok_Dosp = KomStr.Rok_Dosp
        Me.bUces = KomStr.Uces
        Me.bKojaCena = KomStr.KojaCena
        Me.bRok_Dobav = KomStr.Rok_Dobav
        Me.bPriemPoNar = KomStr.PriemPoNar
        Me.bPriv_Lice = KomStr.Priv_Lice
        If btxtSaldo IsNot Nothing Then
            btxtSaldo.Text = KomStr.SaldoVk.ToString("0")
        End If
        If btxtDosp IsNot Nothing Then
            btxtDosp.Text = KomStr.SaldoDosp.ToString("0")
        End If

    End Sub

    ''' <summary>
    ''' True when the text starts with a digit. This is the same test IspSifra and IzlezOdPole use
    ''' to choose a code lookup over a name search.
    ''' </summary>
    Public Function PoSifraE() As Boolean
        If System.Char.IsDigit(System.Convert.ToChar(Me.Text.Substring(0, 1))) Then
            PoSifraE = True
        Else
            PoSifraE = False
        End If
    End Function
    ''' <summary>
    ''' Enter and Tab are not treated as editing, so a scanned value stays marked as scanned; any
    ''' other key marks the text as typed.
    ''' </summary>
    Private Sub OpstBrzKom_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Select Case e.KeyChar
            Case vbCr, vbTab
            Case Else
                bOdBarKod = "N"
        End Select
    End Sub
    Public ReadOnly Property OdBarKod() As String
        Get
            OdBarKod = bOdBarKod
        End Get
    End Property
    Private bImaPodObj As Boolean
    Public ReadOnly Property Sifra_Kup() As String
        Get
            Sifra_Kup = bSifra_Kup
        End Get
    End Property

End Class
