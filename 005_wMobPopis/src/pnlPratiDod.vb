''' <summary>
''' Builds a panel with two disabled multiline labelled text boxes: one under the "status" resource
''' label and one under the "nevnes" resource label, both looked up through ResNasi.Daj. The
''' constructor keeps the owning form, runs the designer setup, then creates the boxes. An exit
''' status is exposed through IzlStatus and the BaraIzlez event.
''' </summary>
Public Class pnlPratiDod
    Inherits wMobPopis.OpstPanel

    Private bIzlezenStatus As frmGlavna.IzlezniStatusi
    Private bVoForma As OpstForm

    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)

    Public Sub New(ByVal VoForma As OpstForm)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        bVoForma = VoForma
        ' Runs after InitializeComponent so the boxes it creates are added once the designer
        ' controls exist.
        DrugoInic()
    End Sub

#Region " Ostalo "
    Private Sub DrugoInic()
        ' ****************************************** ' 
        '   Tu idu reference na kontrole iz Visual   ' 
        '                  Studio-a                  ' 
        ' ****************************************** ' 

        txtLog = New OpstParLblTxt(Me, 55, 8, 170, ResNasi.Daj("status") & ":")
        ' Each box gets 65 extra pixels of height so several lines fit; the second box starts at y
        ' 115, below the first at y 8.
        txtLog.Height += 65
        txtLog.Multiline = True
        ' Disabled, so the user cannot edit the text.
        txtLog.Enabled = False

        txtNeVneseni = New OpstParLblTxt(Me, 55, 115, 170, ResNasi.Daj("nevnes") & ":")
        txtNeVneseni.Height += 65
        txtNeVneseni.Multiline = True
        txtNeVneseni.Enabled = False
        ' ****************************************** ' 
    End Sub

    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property
#End Region

#Region " Moja kontrola "
    Public txtLog As OpstParLblTxt
    Public txtNeVneseni As OpstParLblTxt

#End Region

    Private Sub pnlPratiOpc_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus

    End Sub
End Class
