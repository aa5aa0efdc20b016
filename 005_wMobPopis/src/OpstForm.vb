' Base form for the app's screens: it sizes itself and a TabControl to 240 pixels wide, and
' subclasses add tab pages through DodajPanel. DrugoInic1 hands the form to
' frmGlavna.ResizeControls and is not called by the constructor.
Imports System
Imports System.Drawing
Imports System.Windows.Forms

Public Class OpstForm

    ''' <summary>
    ''' Starts at -1, so after the first DodajPanel it is 0 and then holds the index of the last
    ''' page added.
    ''' </summary>
    Friend bKolkuPaneli As Int32 = -1

    Friend WithEvents TabCel As New TabControl
    Friend GlavnoMeni As MainMenu

    Public Sub New(ByVal Naslov As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.Text = ResNasi.UslDaj(Naslov)
        Call DrugoInicijaliziraj()
    End Sub

    Private Sub DrugoInicijaliziraj()
        If frmGlavna.SkrijMinimize Then Me.MinimizeBox = False
        Dim VisinaEkran As Int32
        ' 270 when Ured.PocketPC_Ekran is true, otherwise 293; the tab control gets the same
        ' height, and only the 270 case gets a MainMenu.
        VisinaEkran = If(Ured.PocketPC_Ekran(), 270, 293)
        Me.Size = New Size(240, VisinaEkran)
        TabCel.Size = New Size(240, VisinaEkran)
        If Ured.PocketPC_Ekran() Then
            GlavnoMeni = New MainMenu()
            Me.Menu = GlavnoMeni
        End If

        Me.Controls.Add(TabCel)

    End Sub

    Public Overridable Function SlednaKontrola(ByVal OdKontrol As Control) As Control
        SlednaKontrola = Nothing
    End Function

    Public Overridable Function PrethodnaKontrola(ByVal OdKontrol As Control) As Control
        PrethodnaKontrola = Nothing
    End Function

    Protected Sub DodajPanel(ByVal pnlDodaj As Panel, ByVal ImePanel As String)
        pnlDodaj.Text = ResNasi.UslDaj(ImePanel)
        TabCel.Controls.Add(pnlDodaj)
        bKolkuPaneli += 1
    End Sub

    Public Sub DrugoInic1()
        Call frmGlavna.ResizeControls(Me)
    End Sub
End Class
