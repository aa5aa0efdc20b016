''' <summary>
''' Dialog form that hosts a pnlIzberiDok panel and records the document the user picks. The panel
''' raises IzbranDokr with the chosen record, which is stored before the form closes, and the caller
''' reads it afterwards through IzbranDokrPod.
''' </summary>
Public Class frmIzberiDok

    Public Sub New(ByVal Naslov As String)
        MyBase.New(Naslov)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        DrugoInic()

        DrugoInic1()
    End Sub


    Private WithEvents pnlDok As pnlIzberiDok

    Private bDokrPolinja As BazaPopisCE.PopisPolinja
    Private wIzbranDokr As BazaPopisCE.PopisPolinja


    Private Sub DrugoInic()

        pnlDok = New pnlIzberiDok(Me)
        DodajPanel(pnlDok, Me.Text)

        ' Zeroed so that a caller reading IzbranDokrPod after the form closes without a pick sees
        ' 0 in both fields.
        wIzbranDokr.Sifra_Oe = 0
        wIzbranDokr.Broj_Lista = 0


        pnlDok.Focus()
    End Sub

    Private Sub pnlDok_IzbranDokr(ByVal IzbDokr As BazaPopisCE.PopisPolinja) Handles pnlDok.IzbranDokr
        wIzbranDokr = IzbDokr
        Me.Close()
    End Sub

    Property IzbranDokrPod() As BazaPopisCE.PopisPolinja
        Get
            IzbranDokrPod = wIzbranDokr
        End Get
        Set(ByVal Value As BazaPopisCE.PopisPolinja)
            wIzbranDokr = Value
        End Set
    End Property



    Private Sub pnlDok_BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi) Handles pnlDok.BaraIzlez

        Me.Close()

    End Sub

    Public Sub ForsEscape()

        pnlDok.ForsEscape()

    End Sub

End Class
