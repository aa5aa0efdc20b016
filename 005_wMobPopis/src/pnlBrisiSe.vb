''' <summary>
''' Panel that wipes all stored data in one pass. Its start button deletes every record through
''' BazaPopListiCE, BazaPopisCE, BazaABarKodCE and BazaKatartCE, in that order, showing progress in
''' a read-only status box. Unlike pnlBrisiDok, success only shows the final status and raises no
''' event. The user leaves through the exit button, which raises BaraIzlez with Kraj.
''' </summary>
Public Class pnlBrisiSe
    Private bIzlezenStatus As frmGlavna.IzlezniStatusi
    Private bVoForma As OpstForm

    Public Sub New(ByVal VoForma As OpstForm)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        bVoForma = VoForma
        'Add any initialization after the InitializeComponent() call

        DrugoInic()
    End Sub

#Region " Vnatresni promenlivi "
    Private txtOpis As OpstParLblTxt
    Private txtStatus As OpstParLblTxt
    Private WithEvents cmdPocni As OpstButtonLok
    Private WithEvents cmdIzlez As OpstButtonLok
#End Region
#Region " Nastani "
    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)
#End Region
    Private Sub DrugoInic()
        txtStatus = New OpstParLblTxt(Me, 52, 10, 190, ResNasi.Daj("status") & ":")
        txtStatus.Enabled = False
        txtOpis = New OpstParLblTxt(Me, 52, 35, 160, ResNasi.Daj("pazi") & ":")
        ' The warning box is disabled here, so its multi-line text cannot be edited.
        txtOpis.Enabled = False
        txtOpis.Height = 100
        txtOpis.Multiline = True
        txtOpis.Text = ResNasi.Daj("poraka-se-ke-brisam")
        cmdPocni = New OpstButtonLok(Me, 10, 150, 90, 30, "k-brisi")
        cmdIzlez = New OpstButtonLok(Me, 130, 150, 90, 30, "k-izlez")
    End Sub
    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return Me.bIzlezenStatus
        End Get
    End Property
#Region " GotFocusi i ostanato "
    Private Sub pnlBrisiSe_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        cmdIzlez.Focus()
    End Sub
#End Region
#Region " Promena status "
    ''' <summary>
    ''' DoEvents lets the status text repaint before the blocking deletion continues on the UI
    ''' thread.
    ''' </summary>
    Private Sub PorStatus(ByVal Poraka As String)
        txtStatus.Text = Poraka
        System.Windows.Forms.Application.DoEvents()
    End Sub
#End Region
#Region " Izlez - nazad "
    Private Sub cmdIzlez_Kliknat() Handles cmdIzlez.Kliknat
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Kraj)
    End Sub
#End Region
#Region " Pocni so prekontrola "
    Private Sub cmdPocni_Kliknat() Handles cmdPocni.Kliknat
        ' Disabled for good on the first click, so a panel instance runs the deletion at most
        ' once.
        cmdPocni.Enabled = False
        Me.PorStatus("Pocnuvam brisenje")
        ' On success only the status changes. The panel stays open, and the exit button is the
        ' only way back.
        If Me.Izbrisi() Then
            Me.PorStatus("IZBRISANO")
        End If
    End Sub
    ''' <summary>
    ''' The first two deletions stop the run as soon as one fails. The bar-code and article
    ''' deletions only clear bRezultat, so both are always attempted. For example, if bar codes fail
    ''' but articles succeed, one message is shown, the articles are still deleted, and the result
    ''' is False.
    ''' </summary>
    Private Function Izbrisi() As Boolean
        Dim bRezultat As Boolean = True
        Try
            If Not BazaPopListiCE.BrisiSiteZapisi() Then
                System.Windows.Forms.MessageBox.Show("Ne se izbrisaa stavki")
                Return False
            End If
            If Not BazaPopisCE.BrisiSiteZapisi() Then
                Me.PorStatus("Ne se izbrisaa popisni listi")
                Return False
            End If
            If Not BazaABarKodCE.BrisiSiteZapisi() Then
                System.Windows.Forms.MessageBox.Show("Ne se izbrisaa bar-kodovi")
                bRezultat = False
            End If
            If Not BazaKatartCE.BrisiSiteZapisi() Then
                System.Windows.Forms.MessageBox.Show("Ne se izbrisaa artiklite")
                bRezultat = False
            End If
        Catch myExc As System.Data.SqlServerCe.SqlCeException
            UnvCE.PrikaziCEGreska(myExc)
            Return False
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
            Return False
        End Try
        Return bRezultat
    End Function
#End Region

End Class
