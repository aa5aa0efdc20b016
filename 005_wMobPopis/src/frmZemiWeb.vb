Public Class frmZemiWeb

    Public Sub New(ByVal Naslov As String)
        MyBase.New(Naslov)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        DrugoInic()

        DrugoInic1()
    End Sub


    Private WithEvents pnlZemi As pnlPrevzemiWeb


    Private Sub DrugoInic()

        'Panel za iscrtuvanje
        pnlZemi = New pnlPrevzemiWeb(Me)


        ' The title comes from the resource key, not from the form text.
        DodajPanel(pnlZemi, ResNasi.Daj("e-prevzemi"))

        pnlZemi.Focus()
    End Sub


    ''' <summary>
    ''' Every exit status closes the form, and nothing is saved here.
    ''' </summary>
    Private Sub pnlZemi_BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi) Handles pnlZemi.BaraIzlez

        Me.Close()

    End Sub
End Class
