''' <summary>
''' Lets the user pick a record from BazaPrevoznikCE by numeric code or by name search, and shows
''' its name in the description label. It follows the base class flow: IspSifra on each text change,
''' IzlezOdPole on validation and NajdiPrv for the first name match. It keeps no attributes beyond
''' the label. The name-search grid opens from the first character, and its height can be changed
''' through ZapisiVisinaGrid.
''' </summary>
Public Class OpstBrzPrev
    Inherits OpstBrzaTugaSifra

    Const KOLKU_PODELODIME As Integer = 3
    Public Sub New(ByVal VoContain As OpstPanel, ByVal VoForma As OpstForm, ByVal xKoor As Integer,
               ByVal yKoor As Integer, ByVal Sirina As Integer, ByVal TextLblPole As String)
        MyBase.New(VoContain, xKoor, yKoor, Sirina, TextLblPole)

        ' Gridot is the same grid as bMojGrid. It gets 239 by 85 when DaliPocketPC is "D", and 232
        ' by 100 otherwise.
        If DaliPocketPC = "D" Then
            bMojGrid.Width = 239
            Gridot.Height = 85
        Else
            bMojGrid.Width = 232
            Gridot.Height = 100
        End If
        ' The label height is doubled plus 5, so a height of 20 becomes 45.
        lblOpisPole.Height = lblOpisPole.Height * 2 + 5



    End Sub
    ''' <summary>
    ''' Runs inside the base constructor. The code must stay in column 0 and the name in column 1,
    ''' because SmestiVoTxt reads them by position.
    ''' </summary>
    Protected Overrides Sub InicSpecif(ByVal NasRasporedKoloni As System.Windows.Forms.DataGridTableStyle)
        NasRasporedKoloni.MappingName = BazaPrevoznikCE.ImeTabelaVoDataSet
        Const Sir2 = 100
        Const Sir1 = 45

        DodajStilKolona("Sifra_Prev", "k-sifra", Sir1, NasRasporedKoloni)
        DodajStilKolona("ImePrevMali", "k-ime", Sir2, NasRasporedKoloni)

    End Sub

    ''' <summary>
    ''' Digit-leading text is an exact code lookup that sets or clears the label. Other text is a
    ''' name search that opens the grid from one character or on a trailing space. A leading "*"
    ''' still needs 4 characters counting the star: "*ab" hides the grid, while "*abc" searches
    ''' "abc" with the second flag False.
    ''' </summary>
    Protected Overrides Sub IspSifra(ByVal wPole As String, ByVal wKolku As Integer)
        ' Empty text also clears the label here.
        If wPole = "" Then
            bMojGrid.DataSource = Nothing
            bMojGrid.Visible = False
            lblOpisPole.Text = ""
            Exit Sub
        End If
        If System.Char.IsDigit(System.Convert.ToChar(wPole.Substring(0, 1))) Then
            Dim WSifFormat As String
            Dim RezDaliImaRed As Boolean
            Dim VoIspStr As BazaPrevoznikCE.PrevPolinja

            WSifFormat = SrediSifra(wPole, 6)
            KonekcProvAkt()
            RezDaliImaRed = _
                    BazaPrevoznikCE.ZemiStr(WSifFormat, VoIspStr)
            bMojGrid.Visible = False
            If Not RezDaliImaRed Then
                lblOpisPole.Text = ""
            Else
                lblOpisPole.Text = VoIspStr.ImePrev
            End If
        Else
            Dim Mojasd As DataSet
            Dim DaliOd0kolku As Boolean
            Dim KolkuDadeno As Integer
            KolkuDadeno = wPole.Trim.Length
            If wPole.Length > 0 AndAlso wPole.EndsWith(" ") Then
                bMojGrid.Visible = True
                wPole = wPole.Trim
            Else
                If KolkuDadeno >= 1 Then
                    bMojGrid.Visible = True
                Else
                    bMojGrid.Visible = False
                End If
            End If
            Mojasd = New DataSet
            DaliOd0kolku = True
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
               BazaPrevoznikCE.ZemiStr("qe!", DaliOd0kolku, 0, Mojasd, True)
                Else
                    RezBrRedDvizenje = _
                        BazaPrevoznikCE.ZemiStr(wPole, DaliOd0kolku, 0, Mojasd, True)
                End If
                bMojGrid.DataSource = Mojasd.Tables(BazaPrevoznikCE.ImeTabelaVoDataSet)
            End If
        End If
    End Sub

    ''' <summary>
    ''' On validation, a digit-leading code is rewritten in its 6-wide SrediSifra form, or erased
    ''' when no record matches. Assigning Text runs IspSifra again through TextChanged, and any
    ''' other text is kept.
    ''' </summary>
    Protected Overrides Sub IzlezOdPole()
        Dim Wpole As String
        Wpole = Me.Text.Trim

        If Wpole = "" Then
            Me.Text = ""
            lblOpisPole.Text = ""
            Exit Sub
        End If
        If System.Char.IsDigit(System.Convert.ToChar(Wpole.Substring(0, 1))) Then
            Dim WSifFormat As String
            Dim RezDaliImaRed As Boolean
            Dim VoIspStr As BazaPrevoznikCE.PrevPolinja
            WSifFormat = SrediSifra(Wpole, 6)
            KonekcProvAkt()
            RezDaliImaRed = _
                    BazaPrevoznikCE.ZemiStr(WSifFormat, VoIspStr)
            If Not RezDaliImaRed Then
                Me.Text = ""
                lblOpisPole.Text = ""
            Else
                Me.Text = WSifFormat
                lblOpisPole.Text = VoIspStr.ImePrev
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes the first record whose name matches. A "*" followed by at least one character turns
    ''' the second flag off, and a negative ZemiStr result clears both the field and the label.
    ''' </summary>
    Public Overrides Sub NajdiPrv()
        Dim SoIme As String
        Dim DaliOd0kolku As Boolean
        Dim VoIspStr() As BazaPrevoznikCE.PrevPolinja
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
        If BazaPrevoznikCE.ZemiStr(SoIme, DaliOd0kolku, 0, VoIspStr) < 0 Then
            Me.Text = ""
            lblOpisPole.Text = ""
        Else
            Dim wRed As Integer
            wRed = 0
            Me.Text = VoIspStr(wRed).Sifra_Prev
            lblOpisPole.Text = VoIspStr(wRed).ImePrev

        End If
    End Sub
    Public ReadOnly Property ImePrev() As String
        Get
            ImePrev = Me.lblOpisPole.Text.Trim
        End Get
    End Property

    ''' <summary>
    ''' Clearing Text runs IspSifra with empty text, which hides the grid; the label is then cleared
    ''' through OpisPole.
    ''' </summary>
    Public Overrides Sub Odnovo()
        Me.Text = ""
        Me.OpisPole = ""

    End Sub


    ''' <summary>
    ''' Reads or sets the grid height, which the constructor starts at 85 or 100.
    ''' </summary>
    Public Property ZapisiVisinaGrid() As Integer
        Get
            ZapisiVisinaGrid = Me.Gridot.Height
        End Get
        Set(ByVal Value As Integer)
            Me.Gridot.Height = Value
        End Set
    End Property

End Class
