''' <summary>
''' Hosts a sending panel and a status panel, both titled from resource strings, and copies the
''' sender's log and not-entered lists into the status panel's text boxes whenever it reports them.
''' </summary>
Public Class frmPratiGPRS

    Public Sub New(ByVal Naslov As String)
        MyBase.New(Naslov)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        DrugoInic()

        DrugoInic1()
    End Sub


    Private WithEvents pnlPrati As pnlPratiWeb
    Private WithEvents pnlPratiOpis As pnlPratiDod

    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)


    Private Sub DrugoInic()

        'Panel za iscrtuvanje
        pnlPrati = New pnlPratiWeb(Me)


        DodajPanel(pnlPrati, ResNasi.Daj("e-prati"))

        pnlPratiOpis = New pnlPratiDod(Me)
        DodajPanel(pnlPratiOpis, ResNasi.Daj("e-status"))


        pnlPrati.Focus()
    End Sub

    Private Sub pnlPrati_BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi) Handles pnlPrati.BaraIzlez


        Me.Close()


        ' The form closes first and then reports Nazad to its own listeners, whatever status the
        ' panel sent.
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Nazad)


    End Sub

    Private Sub pnlPrati_ZapisiLog(ByVal TextLog As String, ByVal NeVneseni As String) Handles pnlPrati.ZapisiLog

        pnlPratiOpis.txtLog.Text = TextLog

        pnlPratiOpis.txtNeVneseni.Text = NeVneseni

    End Sub

End Class
