' Looks up records through BazaKatArt as the user types into an inherited input field, and caches
' the fields of the record that is found. In IspSifra, input starting with a digit is padded by
' TekProm.SrediSifra to width 6 and fetched as one record whose ImeArt fills the label. Other
' input fills the inherited grid with matches once it ends in a space or reaches
' BazaKonfigCE.KolkuBrz_Art characters. IzlezOdPole and NajdiPrv copy Cena, MalCena, GotCena,
' Sostojba, ImaKomerc and Rabat_Dali from a found record into fields read by the properties, and
' reset them to zero and "D" when nothing matches; Odnovo does the same reset. Focus changes
' switch the bar-code reader on and off through modPrv.MojBarKod.
Partial Public Class OpstBrzArt
    Inherits OpstBrzaTugaSifra

    Private bCena, bMalCena, bGotCena As Decimal
    Private bImaKomerc As Decimal
    Private bRabatDali As String
    Private bSostojba As Decimal
    Private Const KOLKU_PODELODIME As Integer = 3

    Public Sub New(ByVal VoContain As OpstPanel, ByVal VoForma As OpstForm, _
                ByVal xKoor As Integer, ByVal yKoor As Integer, ByVal Sirina As Integer, _
                ByVal TextLblPole As String)

        MyBase.New(VoContain, xKoor, yKoor, Sirina, TextLblPole)

        ' Picks grid sizes by the platform flag from modPrv.
        If modPrv.DaliPocketPC = "D" Then
            bMojGrid.Width = 239
            Gridot.Height = 178
        Else
            bMojGrid.Width = 232
            Gridot.Height = 193
        End If

        ' Makes the label about two lines tall. For example, a 20-pixel label becomes 55 on
        ' SymbolMC70 and 45 elsewhere.
        If KojUred = KoiUredi.SymbolMC70 Then
            lblOpisPole.Height = lblOpisPole.Height * 2 + 15
        Else
            lblOpisPole.Height = lblOpisPole.Height * 2 + 5
        End If

    End Sub
#Region " InicSpecif "
    Protected Overrides Sub InicSpecif(ByVal NasRasporedKoloni As DataGridTableStyle)

        ' The style applies only when its MappingName equals the name of the table bound in
        ' IspSifra.
        NasRasporedKoloni.MappingName = BazaKatArt.ImeTabelaVoDataSet

        Dim sirina, sirinaSifra As Integer

        sirina = 100
        sirinaSifra = 45

        UnvGrid.DodajStilKolona("Sifra_Art", "k-sifra", sirinaSifra, NasRasporedKoloni)
        UnvGrid.DodajStilKolona("ImeArtMali", "k-ime", sirina, NasRasporedKoloni)
        UnvGrid.DodajStilKolona("Cena", "k-cena", 30, NasRasporedKoloni)
        UnvGrid.DodajStilKolona("Sostojba", "k-zaliha", 30, NasRasporedKoloni)
    End Sub
#End Region


#Region " IspSifra "
    Protected Overrides Sub IspSifra(ByVal wPole As String, ByVal wKolku As Integer)
        ' Empty input clears and hides the grid and the label.
        If wPole = "" Then
            Me.bMojGrid.DataSource = Nothing
            Me.bMojGrid.Visible = False
            Me.lblOpisPole.Text = ""
            Exit Sub
        End If

        Dim ArtDetali As BazaKatArt.ArtPolinja
        ' A leading digit means an exact code lookup. The grid stays hidden, and the label shows
        ' the record name or becomes empty.
        If Char.IsDigit(Convert.ToChar(wPole.Substring(0, 1))) = True Then
            Dim strSifra As String = TekProm.SrediSifra(wPole, 6)
            UnvCE.KonekcProvAkt()
            If BazaKatArt.ZemiStr(strSifra, False, ArtDetali, Nothing, True) = False Then
                'ne e vo komerc param
                'ne go najde vo KomerKon,ne go najde vo KatMagacin
                Me.bMojGrid.Visible = False
                Me.lblOpisPole.Text = ""
            Else
                Me.bMojGrid.Visible = False
                Me.lblOpisPole.Text = ArtDetali.ImeArt
            End If
        Else
            Dim ds As DataSet
            Dim bDaliOchisti As Boolean
            ' The length is taken after trimming, so surrounding spaces do not count toward the
            ' threshold.
            Dim l As Integer = wPole.Trim().Length

            ' A trailing space forces the grid open whatever the length. For example, with
            ' KolkuBrz_Art at 3, "ab" hides the grid, while "abc" and "ab " show it.
            If wPole.Length > 0 AndAlso wPole.EndsWith(" ") Then
                Me.bMojGrid.Visible = True
                wPole = wPole.Trim()
            ElseIf l >= BazaKonfigCE.KolkuBrz_Art Then
                Me.bMojGrid.Visible = True
            Else
                Me.bMojGrid.Visible = False
            End If
            ds = New DataSet
            bDaliOchisti = True

            ' A leading "*" needs at least 4 trimmed characters. For example, "*abc" searches
            ' "abc" with bDaliOchisti False, while "*ab" hides the grid.
            If bMojGrid.Visible AndAlso wPole.StartsWith("*") Then
                If l < 4 Then
                    bMojGrid.Visible = False
                Else
                    bDaliOchisti = False
                    wPole = wPole.Substring(1)
                End If

            End If

            If bMojGrid.Visible Then

                UnvCE.KonekcProvAkt()
                Dim wKolkuRekordi As Integer
                If Me.bMojGrid.Visible = False Then
                    wKolkuRekordi = BazaKatArt.ZemiStr("qe!", bDaliOchisti, 0, ds, True, Nothing, True)
                Else

                    wKolkuRekordi = BazaKatArt.ZemiStr(wPole, bDaliOchisti, 0, ds, True, Nothing, True)

                End If
                ' Binds the result table named to match the style set in InicSpecif.
                bMojGrid.DataSource = ds.Tables(BazaKatArt.ImeTabelaVoDataSet)
            End If
        End If
    End Sub



#End Region

    Protected Overrides Sub IzlezOdPole()
        Dim wVlez As String = Me.Text.Trim
        Dim ArtDetali As BazaKatArt.ArtPolinja

        If wVlez = "" Then
            Me.Text = ""
            Me.lblOpisPole.Text = ""
            Exit Sub
        Else

            ' Only input starting with a digit is looked up. Other input keeps its text and leaves
            ' the cached fields as they were.
            If Char.IsDigit(Convert.ToChar(wVlez.Substring(0, 1))) = True Then
                Dim strSifra As String
                strSifra = TekProm.SrediSifra(wVlez, 6)
                UnvCE.KonekcProvAkt()
                If BazaKatArt.ZemiStr(strSifra, False, ArtDetali, Nothing, True) = False Then
                    'ne e vo komerc param
                    'ne go najde vo KomerKon,ne go najde vo KatMagacin

                    Me.Text = ""
                    Me.lblOpisPole.Text = ""
                    bCena = 0
                    bMalCena = 0
                    bGotCena = 0
                    bSostojba = 0
                    bImaKomerc = 0
                    bRabatDali = "D"

                Else

                    ' Replaces the typed text with the padded code, so "12" is shown in its
                    ' width-6 form.
                    Me.Text = strSifra
                    Me.lblOpisPole.Text = ArtDetali.ImeArt
                    bCena = ArtDetali.Cena
                    bMalCena = ArtDetali.MalCena
                    bGotCena = ArtDetali.GotCena
                    bSostojba = ArtDetali.Sostojba
                    bImaKomerc = ArtDetali.ImaKomerc
                    bRabatDali = ArtDetali.Rabat_Dali
                End If
            End If
        End If
    End Sub


    Public Overrides Sub NajdiPrv()
        Dim wVlez As String = Me.Text.Trim

        If wVlez = "" Then
            Exit Sub
        End If

        Dim wVoIna As Integer = 0
        Dim ArtDetali() As BazaKatArt.ArtPolinja
        Dim bDaliOchisti As Boolean

        ' Works only on input that does not start with a digit. A lone "*" is searched as it
        ' stands, while a longer one has the star stripped.
        If Char.IsDigit(Convert.ToChar(wVlez.Substring(0, 1))) = False Then
            'pocnuva so bukva
            bDaliOchisti = True
            If wVlez.StartsWith("*") AndAlso wVlez.Length > 1 Then
                bDaliOchisti = False
                wVlez = wVlez.Substring(1)
            End If
            UnvCE.KonekcProvAkt()
            ' A negative result means no match. Otherwise the first record in the result is taken.
            If BazaKatArt.ZemiStr(wVlez, bDaliOchisti, 0, ArtDetali, Nothing, True) < 0 Then
                Me.Text = ""
                Me.lblOpisPole.Text = ""
                bCena = 0
                bMalCena = 0
                bGotCena = 0
                bSostojba = 0
                bImaKomerc = 0
                bRabatDali = "D"
            Else
                wVoIna = 0
                Me.Text = ArtDetali(wVoIna).Sifra_Art
                Me.lblOpisPole.Text = ArtDetali(wVoIna).ImeArt
                bCena = ArtDetali(wVoIna).Cena
                ' Goes through the GotCena property, which stores into bGotCena like the other
                ' assignments.
                GotCena = ArtDetali(wVoIna).GotCena
                bMalCena = ArtDetali(wVoIna).MalCena
                bSostojba = ArtDetali(wVoIna).Sostojba
                bImaKomerc = ArtDetali(wVoIna).ImaKomerc
                Me.bRabatDali = ArtDetali(wVoIna).Rabat_Dali
            End If
        End If
    End Sub

#Region " Get&Set"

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
            ' Read from the label, so it reflects the last lookup or reset.
            Return Me.lblOpisPole.Text.Trim()
        End Get
    End Property

    Public ReadOnly Property RabatDali() As String
        Get
            ' Read-only here; only the lookups and Odnovo set it, with "D" after a miss or reset.
            Return bRabatDali
        End Get
    End Property
#End Region

    Public Overrides Sub Odnovo()
        Me.Text = ""
        Me.OpisPole = ""
        Me.bCena = 0
        Me.bSostojba = 0
        Me.bGotCena = 0
        Me.bMalCena = 0
        Me.bImaKomerc = 0
        Me.bRabatDali = "D"
    End Sub


    Private Sub OpstBrzArt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        ' The reader is enabled for the Artikl code type only while this field has focus.
        modPrv.MojBarKod.AktBarKodCitac(IfcBarKodUnv.TipNaKod.Artikl)
    End Sub

    Private Sub OpstBrzArt_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        modPrv.MojBarKod.DeAktBarKodCitac(IfcBarKodUnv.TipNaKod.Artikl)
    End Sub


    Public Property ZapisiVisinaGrid() As Integer
        Get
            ' Exposes the inherited grid height that the constructor sets per platform.
            Return Gridot.Height
        End Get
        Set(ByVal Value As Integer)
            Gridot.Height = Value
        End Set
    End Property

End Class
