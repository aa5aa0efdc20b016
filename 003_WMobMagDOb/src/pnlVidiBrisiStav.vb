' Shows one selected article record (code, name, unit, barcode and quantity) together with confirm
' and delete buttons. The record is passed to the constructor and copied into the boxes while the
' panel is built, so it must already be filled at that point. Confirm raises BaraIzlez with Nazad.
' Delete sets a flag, readable through BrisiStav, and raises TrebaDaSeBrise(True).
' PrethodnaKontrola and SlednaKontrola cycle focus among the quantity box and the two buttons.
' Kolic reads the quantity back from the box's current text.
Imports System
Imports System.Drawing
Imports System.Data.SqlServerCe
Imports System.Diagnostics
Imports System.Windows.Forms

Public Class pnlVidiBrisiStav
    Inherits OpstPanel

    Private bIzlezenStatus As frmGlavna.IzlezniStatusi
    Private WithEvents cmdNaKraj As OpstButtonLok
    Private WithEvents cmdBrisi As OpstButtonLok
    Private txtSifArt As OpstParLblTxt
    Private txtImeArt As OpstParLblTxt
    Private txtEdMera As OpstParLblTxt
    Private txtTezina As OpstParLblTxt
    Private txtBarKod As OpstParLblTxt


    Private bVoForma As OpstForm
    ''' <summary>
    ''' Starts as False and is set to True only by the delete button. No code here resets it.
    ''' </summary>
    Private bTrebaDaSeBrise As Boolean = False
    Private IzbranaStavka As BazaKatartCE.ArtPolinja
    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)
    Public Event TrebaDaSeBrise(ByVal bTrebaDaSeBrise As Boolean)

    Public Sub New(ByVal VoForma As OpstForm, ByVal Izbrana1Stavka As BazaKatartCE.ArtPolinja)
        MyBase.New()
        InitializeComponent()
        IzbranaStavka = Izbrana1Stavka
        bVoForma = VoForma
        DrugoInic()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        '
        'pnlDok
        '
        Me.Text = ""
    End Sub

#Region "CONTROLS LISTBOX"

    Private Sub DrugoInic()

        'Artikl, one so..
        txtSifArt = New OpstParLblTxt(Me, 54, 2, 90, "k-artikl")
        txtSifArt.ReadOnly = True
        txtImeArt = New OpstParLblTxt(Me, 54, 25, 170, "k-ime")
        ' The name box gets extra height equal to the code box's height and becomes multiline, so
        ' long article names wrap onto a second line.
        txtImeArt.Height += txtSifArt.Height
        txtImeArt.Multiline = True
        txtImeArt.ReadOnly = True
        txtEdMera = New OpstParLblTxt(Me, 54, 75, 50, "k-edm")
        txtEdMera.ReadOnly = True
        txtBarKod = New OpstParLblTxt(Me, 54, 100, 160, "k-barkod")
        txtBarKod.ReadOnly = True
        ' The quantity box is the only box left editable. It gets a 16-point font and 1.4 times
        ' its height, so a height of 20 becomes 28.
        txtTezina = New OpstParLblTxt(Me, 54, 125, 120, "k-krt-kolic")
        txtTezina.Font = New Font(txtTezina.Font.Name, 16, FontStyle.Regular)
        txtTezina.Size = New Size(txtTezina.Width, Convert.ToInt32(txtTezina.Height * 1.4))

        ' This runs before the buttons are created and depends on IzbranaStavka having been set by
        ' the constructor.
        NapolniPolinja()

        cmdNaKraj = New OpstButtonLok(Me, 70, 212, 75, 30, "k-potvrdi")
        cmdBrisi = New OpstButtonLok(Me, 155, 212, 75, 30, "k-cmdbrisi")
    End Sub

    Private Sub NapolniPolinja()
        txtSifArt.Text = IzbranaStavka.Sifra_Art
        txtImeArt.Text = IzbranaStavka.ImeArt
        txtEdMera.Text = IzbranaStavka.EdMera
        txtBarKod.Text = IzbranaStavka.Nom
        txtTezina.Text = IzbranaStavka.Tezina.ToString
    End Sub

    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property

    Private Sub cmdNaKraj_Kliknat() Handles cmdNaKraj.Kliknat
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Nazad)
    End Sub

    Private Sub cmdBrisi_Kliknat() Handles cmdBrisi.Kliknat
        bTrebaDaSeBrise = True
        RaiseEvent TrebaDaSeBrise(bTrebaDaSeBrise)
    End Sub

    Public ReadOnly Property BrisiStav() As Boolean
        Get
            Return bTrebaDaSeBrise
        End Get
    End Property

    ''' <summary>
    ''' Setting this only replaces the stored record. NapolniPolinja is called only during
    ''' construction, so the boxes keep showing the earlier values.
    ''' </summary>
    Public WriteOnly Property EdnaStavka() As BazaKatartCE.ArtPolinja
        Set(ByVal value As BazaKatartCE.ArtPolinja)
            IzbranaStavka = value


        End Set
    End Property

    ''' <summary>
    ''' Moves backward through quantity → delete → confirm → quantity, focusing the chosen control.
    ''' For any other control it returns Nothing and leaves focus where it is.
    ''' </summary>
    Public Overrides Function PrethodnaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim Prethodni As Windows.Forms.Control = Nothing
        If Kontrola Is txtTezina Then
            Prethodni = cmdBrisi
        ElseIf Kontrola Is cmdNaKraj Then
            Prethodni = txtTezina
        ElseIf Kontrola Is cmdBrisi Then
            Prethodni = cmdNaKraj
        Else
            Exit Function
        End If
        Prethodni.Focus()

        Return Prethodni
    End Function

    ''' <summary>
    ''' Moves forward through quantity → confirm → delete → quantity. For a control outside this
    ''' cycle it returns Nothing without changing focus.
    ''' </summary>
    Public Overrides Function SlednaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim Sledni As Windows.Forms.Control = Nothing
        If Kontrola Is txtTezina Then
            Sledni = cmdNaKraj
        ElseIf Kontrola Is cmdNaKraj Then
            Sledni = cmdBrisi
        ElseIf Kontrola Is cmdBrisi Then
            Sledni = txtTezina
        Else
            Exit Function
        End If

        Sledni.Focus()
        Return Sledni
    End Function

    ''' <summary>
    ''' Focus goes to the quantity box with its text selected, so typing replaces the shown amount
    ''' instead of adding to it.
    ''' </summary>
    Private Sub pnlVidiBrisiStav_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        txtTezina.Focus()
        txtTezina.SelectAll()
    End Sub

    ''' <summary>
    ''' This parses the box's current text, so it reflects any edit the user made rather than the
    ''' record's original Tezina.
    ''' </summary>
    Public ReadOnly Property Kolic() As Decimal
        Get
            Return Konv.TxtVoDec(txtTezina.Text)
        End Get
    End Property

#End Region

End Class
