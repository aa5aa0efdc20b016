' An "about" panel that shows the application name, version, build and date as disabled label/text
' pairs, plus one exit button. The values come from fixed fields set in the class. Captions are
' read through ResNasi.Daj while the panel is being built, so the resource manager should be
' prepared before construction. Pressing exit raises BaraIzlez with Kraj so the hosting form can
' close the panel.
Option Explicit On

Imports System
Imports System.Drawing
Imports System.Diagnostics
Imports System.Windows.Forms

Public Class pnlVer
    Inherits OpstPanel

    Private wVer As String = "8712" '19/12/2008
    Private wBuild As String = "1.2"
    Private wDatum As String = "19.12.2008"

    Public Shared AppOvaa As String = "DORRONO-DOB"

    Private bIzlezenStatus As frmGlavna.IzlezniStatusi
    Private bVoForma As OpstForm

    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)

    Private txtApp As OpstParLblTxt
    Private txtVer As OpstParLblTxt
    Private txtBuild As OpstParLblTxt
    Private txtDatum As OpstParLblTxt
    Private WithEvents cmdIzlez As OpstButtonLok

    Public Sub New(ByVal VoForma As OpstForm)
        MyBase.New()
        InitializeComponent()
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
        Me.Text = "frmDokStav"
    End Sub

#Region "CONTROLS LISTBOX"

    Private Sub DrugoInic()
        ' A caption whose key is missing shows the key itself, followed by ":". "Build:" is
        ' written literally, not looked up.
        txtApp = New OpstParLblTxt(Me, 80, 10, 110, ResNasi.Daj("aplikacija") + ":")
        txtVer = New OpstParLblTxt(Me, 80, 35, 110, ResNasi.Daj("verzija") + ":")
        txtBuild = New OpstParLblTxt(Me, 80, 60, 110, "Build:")
        txtDatum = New OpstParLblTxt(Me, 80, 85, 110, ResNasi.Daj("datum") + ":")

        cmdIzlez = New OpstButtonLok(Me, 120, 190, 100, 30, "k-izlez")


        Prikazi()
    End Sub

    ''' <summary>
    ''' Called once from DrugoInic. The boxes are disabled after being filled, so the values can be
    ''' seen but not edited.
    ''' </summary>
    Private Sub Prikazi()

        txtApp.Text = AppOvaa
        txtVer.Text = wVer
        txtBuild.Text = wBuild
        txtDatum.Text = wDatum
        txtApp.Enabled = False
        txtVer.Enabled = False
        txtBuild.Enabled = False
        txtDatum.Enabled = False
    End Sub

    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property

    ''' <summary>
    ''' When the panel gets focus, focus passes to the exit button, because it is the only control
    ''' here meant to be used.
    ''' </summary>
    Private Sub pnlIzberiDok_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        cmdIzlez.Focus()
    End Sub

    ''' <summary>
    ''' The exit button reports Kraj. CistoPotvrdi, which reports Potvrda, is not called by any
    ''' handler in this class.
    ''' </summary>
    Private Sub cmdIzlez_Kliknat() Handles cmdIzlez.Kliknat
        CistoPonisti()
    End Sub

    Private Sub CistoPotvrdi()
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Potvrda)
    End Sub

    Private Sub CistoPonisti()
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Kraj)
    End Sub


    Private Sub Selekt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        CType(sender, TextBox).SelectAll()
    End Sub

    Private Sub cmdIzlez_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdIzlez.KeyPress
        If e.KeyChar = "I" Then
        Else
            If e.KeyChar = "i" Then
            End If
        End If
    End Sub

#End Region

End Class
