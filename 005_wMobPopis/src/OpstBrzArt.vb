' Backs the article-code entry field: each text change goes to IspSifra, which matches the text
' against the BazaKatartCE catalog, either as a code whose name goes to the description label or
' as a name fragment listed in the base class's popup grid. IzlezOdPole, NajdiPrv and ProcitanKod
' then settle on one code. IzlezOdPole and NajdiPrv also copy that code's values into the b fields
' that the public properties expose. The barcode reader is armed for articles only while this
' field has focus.
Imports System.Windows.Forms
Public Class OpstBrzArt
    Inherits OpstBrzaTugaSifra

    ''' <summary>
    ''' Default count of characters needed after a leading "*" before a name-part search runs; a
    ''' positive KolkuPoDelOdImeArt replaces it.
    ''' </summary>
    Const KOLKU_PODELODIME As Integer = 3
    ''' <summary>
    ''' A "*" entry longer than this counts as a barcode, e.g. "*1234567" becomes PrefixCitliv
    ''' followed by "1234567".
    ''' </summary>
    Const KOLKU_MINBARKOD As Integer = 6

    Private bCena As Decimal
    Private bMalCena As Decimal
    Private bGotCena As Decimal


    Private bImaKomerc As Decimal
    ''' <summary>
    ''' Set to "D" by Odnovo and by the not-found paths of IzlezOdPole and NajdiPrv, otherwise
    ''' copied from Rabat_Dali.
    ''' </summary>
    Private bRabatDali As String

    Private bSostojba As Decimal
    ''' <summary>
    ''' Raised by ProcitanKod with the quantity text decoded from a 13-digit private barcode.
    ''' </summary>
    Public Event OdPrivatenBarKod(ByVal Kolic As String)


    Public Sub New(ByVal VoContain As OpstPanel, ByVal VoForma As OpstForm, ByVal xKoor As Integer, ByVal yKoor As Integer, ByVal Sirina As Integer, ByVal TextLblPole As String)
        ' MyBase.New has already built the grid and called the InicSpecif override, so that
        ' override cannot rely on anything this body sets.
        MyBase.New(VoContain, xKoor, yKoor, Sirina, TextLblPole)

        If DaliPocketPC = "D" Then
            bMojGrid.Width = 239
            Gridot.Height = 85
        Else
            bMojGrid.Width = 232
            Gridot.Height = 100
        End If
        If KojUred = KoiUredi.SymbolMC70 Then
            ' E.g. a label height of 20 becomes 55 on SymbolMC70 and 45 elsewhere.
            lblOpisPole.Height = lblOpisPole.Height * 2 + 15
        Else
            lblOpisPole.Height = lblOpisPole.Height * 2 + 5
        End If
    End Sub

    Protected Overrides Sub InicSpecif(ByVal NasRasporedKoloni As System.Windows.Forms.DataGridTableStyle)
        ' The style applies only to a table with this name, the one IspSifra binds to the grid.
        NasRasporedKoloni.MappingName = BazaKatartCE.ImeTabelaVoDataSet
        Dim SirinaMojaArt As Integer, SirinaMojaArtMali As Integer
        If frmGlavna.PrebarSirokArt Then
            SirinaMojaArt = 152
            SirinaMojaArtMali = 10
        Else
            SirinaMojaArt = 100
            SirinaMojaArtMali = 45
        End If

        ' Sifra_Art and ImeArtMali must stay the first two columns, since SmestiVoTxt in the base
        ' class copies grid columns 0 and 1 into the text and the label.
        UnvGrid.DodajStilKolona("Sifra_Art", "k-sifra", SirinaMojaArtMali, NasRasporedKoloni)
        UnvGrid.DodajStilKolona("ImeArtMali", "k-ime", SirinaMojaArt, NasRasporedKoloni)
        UnvGrid.DodajStilKolona("Cena", "k-cena", 30, NasRasporedKoloni)
        UnvGrid.DodajStilKolona("Sostojba", "k-zaliha", 30, NasRasporedKoloni)
        If frmGlavna.PrebarSirokArt Then
            UnvGrid.DodajStilKolona("Sifra_Art_Mali", "k-sifra", 45, NasRasporedKoloni)
        End If

    End Sub

    ''' <summary>
    ''' Chooses by the leading characters: blank or prefixed text hides the grid, a long "*" entry
    ''' is rewritten as a barcode, and a leading digit is looked up as a code. With AlfaSifArt "D",
    ''' any start but "*" or "%" is also looked up as a code. The rest becomes a grid search.
    ''' </summary>
    Protected Overrides Sub IspSifra(ByVal wPole As String, ByVal wKolku As Integer)

        If wPole = "" OrElse wPole = " " Then
            bMojGrid.DataSource = Nothing
            bMojGrid.Visible = False
        ElseIf wPole.StartsWith(IfcBarKodUnv.PrefixCitliv) Then
            bMojGrid.DataSource = Nothing
            bMojGrid.Visible = False
        ElseIf wPole.Substring(0, 1) = "*" AndAlso wPole.Length > KOLKU_MINBARKOD Then


            ' Setting Text raises TextChanged again; the new text starts with PrefixCitliv, so the
            ' nested call only hides the grid.
            Text = IfcBarKodUnv.PrefixCitliv & wPole.Substring(1)
            Me.SelectionStart = Text.Length
            bMojGrid.DataSource = Nothing
            bMojGrid.Visible = False
        ElseIf wPole.Substring(0, 1) = "*" AndAlso KolkuPoDelOdImeArt < 0 Then
            bMojGrid.DataSource = Nothing
            bMojGrid.Visible = False

        ElseIf Char.IsDigit(Convert.ToChar(wPole.Substring(0, 1))) OrElse (AlfaSifArt = "D" AndAlso wPole.Substring(0, 1) <> "*" AndAlso wPole.Substring(0, 1) <> "%") Then

            Dim wSif6Zn As String
            If AlfaSifArt = "D" Then
                wSif6Zn = wPole
            Else
                wSif6Zn = TekProm.SrediSifra(wPole, 6) 'prvo dopolni do 6 zn so nuli:)
            End If
            Dim LoklArt As BazaKatartCE.ArtPolinja
            UnvCE.KonekcProvAkt()
            Dim wImaGo As Boolean = BazaKatartCE.ZemiStr(wSif6Zn, LoklArt)
            bMojGrid.Visible = False
            If wImaGo Then lblOpisPole.Text = LoklArt.ImeArt Else lblOpisPole.Text = ""

        Else

            ' Measured before the trailing space is trimmed below, so "*abc " counts as 4.
            Dim wMinKolku As Integer = wPole.Trim.Length 'Post/ Trim
            If wPole.Length > 0 AndAlso wPole.EndsWith(" ") Then
                bMojGrid.Visible = True
                wPole = wPole.Trim
            ElseIf wMinKolku >= BazaKonfigCE.KolkuBrz_Art Then
                bMojGrid.Visible = True
            Else
                bMojGrid.Visible = False
            End If

            Dim rdsLok As New DataSet
            Dim Najdobro As Integer, DaliPrebarajVoImeArt As Boolean = True
            If bMojGrid.Visible AndAlso wPole.StartsWith("*") Then

                Dim WlimKolkuPodImeArt As Integer = KOLKU_PODELODIME

                If KolkuPoDelOdImeArt < 0 Then
                    WlimKolkuPodImeArt = -1
                ElseIf KolkuPoDelOdImeArt > 0 Then
                    WlimKolkuPodImeArt = KolkuPoDelOdImeArt
                End If
                ' The star counts toward wMinKolku, hence the + 1: with the default limit 3,
                ' "*abc" searches for "abc" while "*ab" keeps the grid hidden.
                If wMinKolku < WlimKolkuPodImeArt + 1 Then
                    bMojGrid.Visible = False
                ElseIf wMinKolku >= 2 AndAlso Char.IsDigit(Convert.ToChar(wPole.Substring(1, 1))) Then
                    bMojGrid.Visible = False
                ElseIf WlimKolkuPodImeArt < 0 Then
                    bMojGrid.Visible = False
                Else
                    ' The star is dropped and ZemiStr gets DaliPrebarajVoImeArt False; text
                    ' without a star keeps True.
                    DaliPrebarajVoImeArt = False
                    wPole = wPole.Substring(1)
                End If

            End If

            If bMojGrid.Visible Then
                UnvCE.KonekcProvAkt()
                If bMojGrid.Visible = False Then

                    Najdobro = BazaKatartCE.ZemiStr("qe!", DaliPrebarajVoImeArt, 0, rdsLok, True)

                Else

                    Najdobro = BazaKatartCE.ZemiStr(wPole, DaliPrebarajVoImeArt, 0, rdsLok, True)

                End If
                bMojGrid.DataSource = rdsLok.Tables(BazaKatartCE.ImeTabelaVoDataSet)


            End If
        End If

    End Sub
    Public Sub IzleziOdPoleNapolniPolinja()
        IzlezOdPole()
    End Sub

    ''' <summary>
    ''' Resolves the code when the field is left. Some entries pass through with text and values
    ''' unchanged: those with a non-digit start, or with a "*" or "%" start when AlfaSifArt is "D".
    ''' IspSifra would not treat these as codes either.
    ''' </summary>
    Protected Overrides Sub IzlezOdPole()
        Dim wVlez As String = Me.Text.Trim

        Dim LoklArt As BazaKatartCE.ArtPolinja
        If wVlez = "" Then
            Me.Text = ""
            OpisPole = ""
            Return
        ElseIf Char.IsDigit(Convert.ToChar(wVlez.Substring(0, 1))) OrElse (AlfaSifArt = "D" AndAlso wVlez.Substring(0, 1) <> "*" AndAlso wVlez.Substring(0, 1) <> "%") Then
            Dim wSif6Zn As String
            If AlfaSifArt = "D" Then
                wSif6Zn = wVlez
            Else
                wSif6Zn = TekProm.SrediSifra(wVlez, 6) 'prvo dopolni do 6 zn so nuli:)
            End If

            UnvCE.KonekcProvAkt()
            Dim wImaGo As Boolean = BazaKatartCE.ZemiStr(wSif6Zn, LoklArt)
            ' An unknown code is kept only when PrimiNepoznatiSifri is "D"; otherwise text, label
            ' and all values are cleared.
            If wImaGo = False AndAlso PrimiNepoznatiSifri <> "D" Then
                Me.Text = ""
                OpisPole = ""
                bCena = 0
                bMalCena = 0
                bGotCena = 0
                bSostojba = 0
                bImaKomerc = 0
                ' Postoecka znacena so vrska so glavniot rabat
                bRabatDali = "D"

            Else
                ' Writing Text re-runs IspSifra, which repeats the lookup for the label; for an
                ' accepted unknown code the values below are whatever ZemiStr left in LoklArt.
                Me.Text = wSif6Zn
                OpisPole = LoklArt.ImeArt
                bCena = LoklArt.Cena
                bMalCena = LoklArt.MalCena
                bGotCena = LoklArt.GotCena
                bSostojba = LoklArt.Sostojba
                bImaKomerc = LoklArt.ImaKomerc
                bRabatDali = LoklArt.Rabat_Dali

            End If


        End If

    End Sub

    ''' <summary>
    ''' Fills the field from the first catalog match for name-like text; code-like text and prefixed
    ''' or long "*" barcode entries only return.
    ''' </summary>
    Public Overrides Sub NajdiPrv()

        Dim BrzoSt As String = Me.Text.Trim
        If BrzoSt = "" Then
            Return
        Else
            Dim Rez() As BazaKatartCE.ArtPolinja

            If Char.IsDigit(Convert.ToChar(BrzoSt.Substring(0, 1))) OrElse AlfaSifArt = "D" Then
                GoTo MaticnoUpuv
            ElseIf BrzoSt.StartsWith(IfcBarKodUnv.PrefixCitliv) Then
                GoTo MaticnoUpuv
            Else
                Dim DaliPrebarajVoImeArt As Boolean = True
                If BrzoSt.StartsWith("*") Then
                    If BrzoSt.Length > KOLKU_MINBARKOD Then 'limited 6 za celen bkod
                        Me.Text = IfcBarKodUnv.PrefixCitliv & BrzoSt.Substring(1)
                        Me.SelectionStart = Me.Text.Length
                        GoTo MaticnoUpuv
                    End If
                    If KolkuPoDelOdImeArt < 0 Then
                        Me.Text = ""
                        GoTo MaticnoUpuv
                    Else
                        If BrzoSt.Length > 1 Then 'Ova E zatoa sto ne sakam prazno sto znaci i nesto:)
                            DaliPrebarajVoImeArt = False
                            BrzoSt = BrzoSt.Substring(1)
                        End If
                    End If
                End If

                UnvCE.KonekcProvAkt()
                Dim Najdobro As Integer = BazaKatartCE.ZemiStr(BrzoSt, DaliPrebarajVoImeArt, 0, Rez)
                ' A negative result means no match and resets the field the way Odnovo does.
                If Najdobro < 0 Then
                    Me.Text = ""
                    OpisPole = ""
                    bCena = 0
                    bMalCena = 0
                    bGotCena = 0
                    bSostojba = 0
                    bImaKomerc = 0
                    ' Postoecka znacena so vrska so glavniot rabat
                    bRabatDali = "D"
                    GoTo Prbraj
                Else
                    Dim wKoj As Integer = 0
                    Me.Text = Rez(wKoj).Sifra_Art
                    OpisPole = Rez(wKoj).ImeArt
                    bCena = Rez(wKoj).Cena
                    GotCena = Rez(wKoj).GotCena
                    bMalCena = Rez(wKoj).MalCena
                    bSostojba = Rez(wKoj).Sostojba
                    bImaKomerc = Rez(wKoj).ImaKomerc
                    bRabatDali = Rez(wKoj).Rabat_Dali

                End If

            End If
MaticnoUpuv:
            Return
Prbraj:
            Return
        End If
    End Sub

    Public Property Cena() As Decimal
        Get
            Return bCena
        End Get
        Set(ByVal Value As Decimal)
            bCena = Value
        End Set
    End Property

    Public Property MalCena() As Decimal
        Get
            Return bMalCena
        End Get
        Set(ByVal Value As Decimal)
            bMalCena = Value
        End Set
    End Property
    Public Property GotCena() As Decimal
        Get
            Return bGotCena
        End Get
        Set(ByVal Value As Decimal)
            bGotCena = Value
        End Set
    End Property

    Public Property Sostojba() As Decimal
        Get
            Return bSostojba
        End Get
        Set(ByVal Value As Decimal)
            bSostojba = Value
        End Set
    End Property

    Public Property ImaKomerc() As Decimal
        Get
            Return bImaKomerc
        End Get
        Set(ByVal Value As Decimal)
            bImaKomerc = Value
        End Set
    End Property

    Public ReadOnly Property ImeArt() As String
        Get
            Return lblOpisPole.Text.Trim
        End Get
    End Property
    Public ReadOnly Property RabatDali() As String
        Get
            Return bRabatDali
        End Get

    End Property


    Public Overrides Sub Odnovo()
        Me.Text = ""
        Me.OpisPole = ""

        bCena = 0
        bSostojba = 0
        bGotCena = 0
        bMalCena = 0
        bImaKomerc = 0
        bRabatDali = "D"
    End Sub
    ''' <summary>
    ''' Arms the article barcode reader while focused; LostFocus disarms it, and the base GotFocus
    ''' handler still selects the text.
    ''' </summary>
    Private Sub OpstBrzArt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        MojBarKod.AktBarKodCitac(IfcBarKodUnv.TipNaKod.Artikl)

    End Sub
    Private Sub OpstBrzArt_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        MojBarKod.DeAktBarKodCitac(IfcBarKodUnv.TipNaKod.Artikl)
    End Sub

    ''' <summary>
    ''' Tries lookups in this order: ZemiPrvArtiklSoNom on the raw code, keeping it as PrefixCitliv
    ''' plus code when PrimiNepoznatiSifri is "D", and a plain code lookup. Next comes a 13-digit
    ''' private barcode starting with "2", or else ZemiPrvArtiklSoNom on "P" plus the code. Each hit
    ''' sets Text and moves focus on.
    ''' </summary>
    Public Function ProcitanKod(ByVal BarKodot As String) As Boolean
        If BarKodot = "" Then Return False
        Dim wReturn As Boolean = False

        Dim SifraArt As String
        If BazaKatartCE.ZemiPrvArtiklSoNom(BarKodot, SifraArt) Then
            Me.Text = SifraArt
            Me.bVoPanel.SlednaKontrola(Me)

            wReturn = True
        ElseIf PrimiNepoznatiSifri = "D" Then
            Me.Text = IfcBarKodUnv.PrefixCitliv & BarKodot
            Me.bVoPanel.SlednaKontrola(Me)
            wReturn = True

        Else
            Dim LoklArt As BazaKatartCE.ArtPolinja
            If BazaKatartCE.ZemiStr(BarKodot, LoklArt) Then
                Me.Text = LoklArt.Sifra_Art
                Me.bVoPanel.SlednaKontrola(Me)

                wReturn = True

            End If
        End If

        If wReturn Then Return True

        ' Example with KlkChrSifArtPrivBar = 5: "2001234012505" gives code "00123", padded to
        ' "000123", and quantity digits "01250", i.e. 1250 / 1000 formatted as "1.25".
        If BarKodot.Length = 13 AndAlso BarKodot.StartsWith("2") Then 'na proizvodi so privaten barkod
            Dim SifraOdBarKod As String = BarKodot.Substring(1, KlkChrSifArtPrivBar)

            If KlkChrSifArtPrivBar = 5 Then
                SifraOdBarKod = "0" & SifraOdBarKod
            End If
            Dim KolicOdBarKod As String = Konv.ObjVoDec(CInt(BarKodot.Substring(7, 5)) / 1000).ToString("0.###")

            Dim PrivArt As BazaKatartCE.ArtPolinja
            If BazaKatartCE.ZemiStr(SifraOdBarKod, PrivArt) Then
                Me.Text = PrivArt.Sifra_Art
                Me.bVoPanel.SlednaKontrola(Me)

                ' Fires after focus has moved on, so handlers already see the article code in
                ' Text.
                RaiseEvent OdPrivatenBarKod(KolicOdBarKod)

                wReturn = True
            End If

        ElseIf BazaKatartCE.ZemiPrvArtiklSoNom("P" & BarKodot, SifraArt) Then
            Me.Text = SifraArt
            Me.bVoPanel.SlednaKontrola(Me)
            wReturn = True
        End If

        If Not wReturn Then
            MsgBox("Artikl so bar-kod " + BarKodot + " ne postoi")
            Return False
        End If

        Return wReturn

    End Function

    ''' <summary>
    ''' Returns MalCena for "2", GotCena for "3", Cena for any other selector, and 0 when the code
    ''' is not found.
    ''' </summary>
    Public Shared Function NajdiCena(ByVal wSifArt As String, ByVal wKojaCena As String) As Decimal

        Dim LoklArt As BazaKatartCE.ArtPolinja
        Dim Vraten As Decimal = 0
        If BazaKatartCE.ZemiStr(wSifArt, LoklArt) Then
            If wKojaCena = "2" Then
                Vraten = LoklArt.MalCena
            ElseIf wKojaCena = "3" Then
                Vraten = LoklArt.GotCena
            Else
                Vraten = LoklArt.Cena
            End If
        End If


        Return Vraten

    End Function
End Class
