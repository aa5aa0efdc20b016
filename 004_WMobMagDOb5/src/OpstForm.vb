''' <summary>
''' Full-screen borderless form whose content is a single TabControl. Derived forms add their pages
''' through DodajPanel, which counts them, and each change of the selected tab is raised as
''' IzbranPanel with the new index. The constructor runs the designer setup first and then
''' DrugoInicijaliziraj, which sizes the tab control, adds a menu only when DaliPocketPC is "D", and
''' maximizes the window.
''' </summary>
Public Class OpstForm


#Region "Variables"

    Public Event IzbranPanel(ByVal KojPanel As Integer)
    ''' <summary>
    ''' Starts at -1 and DodajPanel adds one per page, so after three pages it is 2, the index of
    ''' the last page added.
    ''' </summary>
    Friend bKolkuPaneli As Integer = -1
    Friend WithEvents TabCel As New System.Windows.Forms.TabControl
    Friend GlavnoMeni As MainMenu

#End Region ' Variables


#Region " Windows Form Designer generated code "

    Public Sub New(ByVal Naslov As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.Text = ResNasi.UslDaj(Naslov)
        DrugoInicijaliziraj()
    End Sub

#End Region ' Windows Form Designer generated code

#Region "Sredi programcinja"

    Private Sub DrugoInicijaliziraj()

        If frmGlavna.SkrijMinimize Then MinimizeBox = False
        Dim yVisTabCntrl As Integer
        If DaliPocketPC = "D" Then
            yVisTabCntrl = 290
        Else
            yVisTabCntrl = 293
        End If

        ' Full width of the primary screen's working area; the height is 290 when DaliPocketPC is
        ' "D", otherwise 293.
        TabCel.Size = New Size(Screen.PrimaryScreen.WorkingArea.Width, yVisTabCntrl)

        If DaliPocketPC = "D" Then
            GlavnoMeni = New MainMenu()
            Me.Menu = GlavnoMeni
        End If

        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.WindowState = FormWindowState.Maximized
        Me.ControlBox = False
        Me.MinimizeBox = False
        Me.BringToFront()
        Me.Controls.Add(TabCel)

    End Sub

    Public Overridable Function SlednaKontrola(ByVal OdKontrol As Control) As Control


    End Function

    Public Overridable Function PrethodnaKontrola(ByVal OdKontrol As Control) As Control

    End Function

#End Region ' Sredi programcinja

#Region "Sredi panel"

    Protected Sub DodajPanel(ByVal pnlDodaj As Panel, ByVal ImePanel As String)

        pnlDodaj.Text = ResNasi.UslDaj(ImePanel)
        TabCel.Controls.Add(pnlDodaj)
        bKolkuPaneli += 1

    End Sub

#End Region ' Sredi panel

#Region "Event"

    Private Sub TabCel_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabCel.SelectedIndexChanged
        RaiseEvent IzbranPanel(TabCel.SelectedIndex)
    End Sub

#End Region ' Event

    Public Sub DrugoInic1()
        frmGlavna.ResizeControls(Me)
    End Sub
End Class
