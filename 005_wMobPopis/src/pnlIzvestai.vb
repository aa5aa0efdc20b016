' Shows a reports menu as a tab page, built the same way as the main menu. In button mode
' (modPrv.DaliResize = "D") the options become stacked buttons; otherwise they are items in a
' popup menu attached to a label. Clicks go to Meni_Click, which raises BaraIzlez for the end code
' or passes the option code and caption to MeniAktSiteCE.MeniAkt. The layout cursor fields must be
' set before DodajMoznost runs.
Option Explicit On 
Imports System.Windows.Forms

Public Class pnlIzvestai
    Inherits TabPage


    Private WithEvents MoeMeniIzv As ContextMenu
    Private WithEvents lblMenuIzv As Label
    Private bVoForma As OpstForm

    Public Event BaraIzlez(ByVal IzlStatus As wMobPopis.frmGlavna.IzlezniStatusi)
    Private Const KodZaKraj As String = "m-krj"


    ''' <summary>
    ''' Holds only the last button created; here that is the single report button.
    ''' </summary>
    Dim WithEvents KopceMid As KopceMeniMdiOpcija
    Dim bKopceInd As Integer = 0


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
        'pnlIzvestai
        '
        Me.Text = "pnlIzvestai"

    End Sub


    Private Sub DrugoInic()
        lblMenuIzv = New Label
        lblMenuIzv.Location = New System.Drawing.Point(10, 10)
        lblMenuIzv.Size = New System.Drawing.Size(60, 13)
        lblMenuIzv.Text = ResNasi.Daj("i-izvestai")
        Me.Controls.Add(lblMenuIzv)


        ' With one option, the only button is placed at x = 10, y = 5 and is 215 × 18 pixels.
        xKor = 10
        yKor = 5
        kopceSirina = 215
        kopceVisina = 18

        MoeMeniIzv = New ContextMenu
        ' A single option with the code "m-pdok" is added.
        Call DodajMoznost(MoeMeniIzv, "i-pregl-lst", "m-pdok")

        ' In button mode the label is hidden and the page can scroll; otherwise the popup is
        ' attached to the label.
        If modPrv.DaliResize = "D" Then
            Me.lblMenuIzv.Visible = False
            Me.AutoScroll = True
        Else
            lblMenuIzv.ContextMenu = MoeMeniIzv
        End If

    End Sub

    Private Sub DodajMoznost(ByVal NekoeMeni As Menu, ByVal ImeMoznost As String, ByVal KodOpcija As String)
        If modPrv.DaliResize = "D" Then
            KopceMid = New KopceMeniMdiOpcija(ResNasi.Daj(ImeMoznost), New KopceMeniMdiOpcija.MeniKlik(AddressOf Meni_Click), KodOpcija, xKor, yKor, kopceSirina, kopceVisina)
            yKor = yKor + kopceVisina + 2
            Me.Controls.Add(KopceMid)
        Else
            Dim mi As MenuItem
            mi = New MeniMdiOpcija(ResNasi.Daj(ImeMoznost), New MeniMdiOpcija.MeniKlik(AddressOf Meni_Click), KodOpcija)
            NekoeMeni.MenuItems.Add(mi)
        End If
    End Sub
    ''' <summary>
    ''' The end code raises Kraj; any other code goes to MeniAktSiteCE.MeniAkt with the option's
    ''' caption and three empty strings.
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
    ''' Empty here, so calling it on this page triggers no navigation.
    ''' </summary>
    Public Sub OdnovoDok()

    End Sub

    Public Sub FokusPrv()
        MoeMeniIzv.Show(Me, New System.Drawing.Point(10, 10))
    End Sub

    ''' <summary>
    ''' Every time the page gets focus, the popup opens at (10, 10). In button mode that popup has
    ''' no items.
    ''' </summary>
    Private Sub pnlIzvestai_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        MoeMeniIzv.Show(Me, New System.Drawing.Point(10, 10))
    End Sub

    ''' <summary>
    ''' The "." key is marked handled and raises Napred to move forward.
    ''' </summary>
    Private Sub MoeMeniIzv_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If e.KeyChar = "." Then
            e.Handled = True
            RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Napred)
        End If
    End Sub

End Class
