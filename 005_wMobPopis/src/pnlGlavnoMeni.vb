' Shows the main menu as a tab page in one of two layouts, chosen by modPrv.DaliResize. When it is
' "D", each option becomes a button stacked down the page. Otherwise each option becomes an item
' in a popup menu attached to a label. Every option carries a code string, and all clicks go to
' Meni_Click. That method raises BaraIzlez for the end code and passes any other code to
' MeniAktSiteCE.MeniAkt. The layout cursor fields are shared by DrugoInic and DodajMoznost, so
' they must be set before the first option is added.
Option Explicit On 
Imports System.Windows.Forms

Public Class pnlGlavnoMeni
    Inherits TabPage


    ''' <summary>
    ''' Popup holding the options in menu mode. In button mode DodajMoznost adds nothing to it, yet
    ''' focus and mouse down still show it.
    ''' </summary>
    Private WithEvents MoeMeni As ContextMenu
    Private WithEvents lblMenu As Label
    Private bVoForma As OpstForm

    Public Event BaraIzlez(ByVal IzlStatus As wMobPopis.frmGlavna.IzlezniStatusi)
    Private Const KodZaKraj As String = "m-krj"

    ''' <summary>
    ''' Refers only to the most recently created button: each button-mode DodajMoznost call
    ''' overwrites it right after the previous button has been added to Controls.
    ''' </summary>
    Dim WithEvents KopceMid As KopceMeniMdiOpcija
    Dim bKopceInd As Integer = 0


    ''' <summary>
    ''' Layout cursor and button size for button mode, read and advanced by DodajMoznost.
    ''' </summary>
    Dim xKor As Integer
    Dim yKor As Integer
    Dim kopceSirina As Integer
    Dim kopceVisina As Integer

    Public Delegate Sub BaraKraj()
    Public Delegate Sub MeniKlik(ByVal sender As Object, ByVal e As System.EventArgs)


    Public Sub New(ByVal VoForma As OpstForm)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        bVoForma = VoForma
        DrugoInic()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        '
        'pnlGlavnoMeni
        '
        Me.Text = "frmGlavna"

    End Sub


    Private Sub DrugoInic()
        lblMenu = New Label
        lblMenu.Location = New System.Drawing.Point(10, 10)
        lblMenu.Size = New System.Drawing.Size(40, 13)
        lblMenu.Text = ResNasi.Daj("i-meni")
        Me.Controls.Add(lblMenu)


        ' yKor starts at 5 and each button adds 18 + 2 = 20, so the eight buttons below sit at y =
        ' 5, 25, 45 … 145.
        xKor = 10
        yKor = 5
        kopceSirina = 215
        kopceVisina = 18

        MoeMeni = New ContextMenu
        Call DodajMoznost(MoeMeni, "i-snimi-baza", "m-snimi")
        Call DodajMoznost(MoeMeni, "i-prov-poc-br", "m-oe-dok")
        Call DodajMoznost(MoeMeni, "i-tek-opc", "m-konfig")
        Call DodajMoznost(MoeMeni, "i-brisi-se", "m-brisi")
        Call DodajMoznost(MoeMeni, "i-tek-ver", "m-ver")
        Call DodajMoznost(MoeMeni, "i-prevz-gprs", "m-zem")
        Call DodajMoznost(MoeMeni, "i-prati-gprs", "m-daj-g")
        Call DodajMoznost(MoeMeni, "i-brisidok", "m-brisidok")

        ' In button mode the label is hidden and the page scrolls, because the stacked buttons may
        ' run past the visible area.
        If modPrv.DaliResize = "D" Then
            Me.lblMenu.Visible = False
            Me.AutoScroll = True
        Else
            lblMenu.ContextMenu = MoeMeni
        End If
    End Sub


    Private Sub DodajMoznost(ByVal NekoeMeni As Menu, ByVal ImeMoznost As String, ByVal KodOpcija As String)
        If modPrv.DaliResize = "D" Then
            KopceMid = New KopceMeniMdiOpcija(ResNasi.Daj(ImeMoznost), New KopceMeniMdiOpcija.MeniKlik(AddressOf Meni_Click), KodOpcija, xKor, yKor, kopceSirina, kopceVisina)
            ' Advancing the cursor after each button keeps a 2-pixel gap between neighbours.
            yKor = yKor + kopceVisina + 2
            Me.Controls.Add(KopceMid)
        Else
            Dim mi As MenuItem
            mi = New MeniMdiOpcija(ResNasi.Daj(ImeMoznost), New MeniMdiOpcija.MeniKlik(AddressOf Meni_Click), KodOpcija)
            NekoeMeni.MenuItems.Add(mi)
        End If
    End Sub
    ''' <summary>
    ''' Any sender that is not a MeniMdiOpcija is cast to KopceMeniMdiOpcija. The end code raises
    ''' Kraj; any other code is passed on with the option's caption and three empty strings.
    ''' </summary>
    Private Sub Meni_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If TypeOf (sender) Is MeniMdiOpcija Then
            Dim MO As MeniMdiOpcija
            MO = sender
            If MO.KodOpcija = KodZaKraj Then
                RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Kraj)
            Else
                Call MeniAktSiteCE.MeniAkt(MO.KodOpcija, MO.Text, "", "", "")
            End If
        Else
            Dim KMO As KopceMeniMdiOpcija
            KMO = sender
            If KMO.KodOpcija = KodZaKraj Then
                RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Kraj)
            Else
                Call MeniAktSiteCE.MeniAkt(KMO.KodOpcija, KMO.Text, "", "", "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks the owner to go back by raising Nazad.
    ''' </summary>
    Public Sub OdnovoDok()
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Nazad)
    End Sub

    Public Sub FokusPrv()
        MoeMeni.Show(Me, New System.Drawing.Point(10, 10))
    End Sub

    Private Sub pnlGlavnoMeni_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        CistoPrikaziMeni()
    End Sub

    ''' <summary>
    ''' The "." key is marked handled so it goes no further, and it raises Napred to move forward.
    ''' </summary>
    Private Sub MoeMeni_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If e.KeyChar = "." Then
            e.Handled = True
            RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Napred)
        End If
    End Sub

    Private Sub CistoPrikaziMeni()
        MoeMeni.Show(Me, New System.Drawing.Point(10, 10))
    End Sub

    Private Sub pnlGlavnoMeni_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        CistoPrikaziMeni()
    End Sub
End Class
