' Shows a pnlFileIzbor panel over the given DataSet and closes when the panel asks to leave,
' recording the reason. The caller reads IzlezenStatus after the form closes, and IzbranRow for
' the row the panel holds as selected.
Partial Public Class frmFileIzbor
    Inherits OpstForm

#Region "periferni nastani formata"

    ''' <summary>
    ''' Starts at Nisto, so closing the form in any way other than the panel's exit request reports
    ''' no choice.
    ''' </summary>
    Private bIzlezenStatus As frmGlavna.IzlezniStatusi = frmGlavna.IzlezniStatusi.Nisto
    Private WithEvents pnlTekPregl As pnlFileIzbor

    Public Sub New(ByVal Naslov As String, ByVal dsFileIzbor As DataSet)
        MyBase.New(Naslov)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        DrugoInic(dsFileIzbor)
        DrugoInic1()

    End Sub

#End Region

    Private Sub DrugoInic(ByVal dsFileIzbor As DataSet)
        pnlTekPregl = New pnlFileIzbor(Me, dsFileIzbor)
        DodajPanel(pnlTekPregl, Me.Text)
        pnlTekPregl.Focus()
    End Sub

    Private Sub pnlTekPregl_BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi) Handles pnlTekPregl.BaraIzlez
        ' The status is reset first, so Kraj leaves Nisto. Statuses not listed below also leave
        ' Nisto and keep the form open.
        bIzlezenStatus = frmGlavna.IzlezniStatusi.Nisto
        If IzlStatus = frmGlavna.IzlezniStatusi.Kraj Then
            Me.Close()
        ElseIf IzlStatus = frmGlavna.IzlezniStatusi.Potvrda Then
            ' Potvrda, Nazad and Izmeni are stored before closing, so IzlezenStatus can report
            ' them to the caller.
            bIzlezenStatus = frmGlavna.IzlezniStatusi.Potvrda
            Me.Close()
        ElseIf IzlStatus = frmGlavna.IzlezniStatusi.Nazad Then
            bIzlezenStatus = frmGlavna.IzlezniStatusi.Nazad
            Me.Close()
        ElseIf IzlStatus = frmGlavna.IzlezniStatusi.Izmeni Then
            bIzlezenStatus = frmGlavna.IzlezniStatusi.Izmeni
            Me.Close()
        End If
    End Sub

    Public ReadOnly Property IzlezenStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property

    ''' <summary>
    ''' Reads live from the panel rather than from a stored copy.
    ''' </summary>
    Public ReadOnly Property IzbranRow() As DataRowView
        Get
            Return pnlTekPregl.IzbranRow
        End Get
    End Property
End Class
