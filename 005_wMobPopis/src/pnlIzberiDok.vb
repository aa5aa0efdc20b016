' Lists stored stocktaking documents in a grid and lets the user pick one or flag it as
' transferred. The constructor first fills dsDokStav through BazaPopisCE.ZemiStr(True, Nothing,
' …), and only then does DrugoInic bind the grid to that table. Several paths lead to SmestiVoTxt:
' Enter or F23 in the grid, a cell click, and the select button. SmestiVoTxt loads the full record
' for the chosen row and raises IzbranDokr. Keys "0" and "1" set the Prenesen flag. Escape and the
' "<-" button raise BaraIzlez with Nazad.
Option Explicit On 
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data


Public Class pnlIzberiDok
    Inherits OpstPanel


    Private WithEvents bGridPrik As DataGridTenok
    Dim bIzlezenStatus As wMobPopis.frmGlavna.IzlezniStatusi
    Private WithEvents cmdOdPocetok As OpstButtonLok
    Private WithEvents cmdNaKraj As OpstButtonLok
    Private WithEvents cmdOdberi As OpstButtonLok
    Private WithEvents cmdNazad As OpstButtonLok

    ''' <summary>
    ''' Holds the single table the grid is bound to. The grid's current row index is used directly
    ''' as a row index into this table.
    ''' </summary>
    Private dsDokStav As DataSet
    Private bVoForma As OpstForm

    Public Event BaraIzlez(ByVal IzlStatus As wMobPopis.frmGlavna.IzlezniStatusi)
    Public Event IzbranDokr(ByVal IzbDokr As BazaPopisCE.PopisPolinja)

    Public Sub New(ByVal VoForma As OpstForm)
        MyBase.New()

        'This call is required by the Windows Form Designer.

        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        bVoForma = VoForma

        ' The order matters: DrugoInic binds the grid to a table in dsDokStav, so the DataSet must
        ' be filled first.
        Call InicDokStav()
        Call DrugoInic()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        '
        'pnlIzberiDok
        '
        Me.Text = "pnlIzberiDok"

    End Sub

    Private Sub DrugoInic()
        bGridPrik = New DataGridTenok
        Me.Controls.Add(bGridPrik)
        bGridPrik.Location = New Point(0, 10)
        bGridPrik.Size = New Size(232, 200)
        ' On a PocketPC screen the grid is widened from 232 to 239 pixels.
        If Ured.PocketPC_Ekran Then bGridPrik.Width = 239

        Dim ts1 As New DataGridTableStyle()
        ts1.MappingName = BazaPopisCE.ImeTabelaVoDataSet

        UnvGrid.DodajStilKolona("Sifra_Oe", "k-krt-krt-org-ed", 0, ts1)
        UnvGrid.DodajStilKolona("Broj_Lista", "k-broj", 35, ts1)
        UnvGrid.DodajStilKolona("Datum", "k-datum", 70, ts1)
        UnvGrid.DodajStilKolona("Opis", "k-opis", 60, ts1)
        UnvGrid.DodajStilKolona("Br_Pec", "k-iznos", 0, ts1)
        UnvGrid.DodajStilKolona("Prenesen", "k-p", 15, ts1)
        UnvGrid.DodajStilKolona("PopisId", "k-id", 40, ts1)

        bGridPrik.TableStyles.Add(ts1)
        bGridPrik.DataSource = dsDokStav.Tables(BazaPopisCE.ImeTabelaVoDataSet)


        ' Four 60-pixel buttons sit side by side at x = 0, 60, 120, 180 and y = 212, just under
        ' the grid, which ends at 10 + 200 = 210.
        cmdNazad = New OpstButtonLok(Me, 0, 212, 60, 30, "<-")
        cmdOdPocetok = New OpstButtonLok(Me, 60, 212, 60, 30, "k-prv")
        cmdNaKraj = New OpstButtonLok(Me, 120, 212, 60, 30, "k-posl")
        cmdOdberi = New OpstButtonLok(Me, 180, 212, 60, 30, "k-odberi")


    End Sub
    Private Sub InicDokStav()
        dsDokStav = New DataSet
        Dim lInd As Integer
        lInd = BazaPopisCE.ZemiStr(True, Nothing, dsDokStav)
    End Sub

    Public ReadOnly Property IzlStatus() As wMobPopis.frmGlavna.IzlezniStatusi
        Get
            IzlStatus = bIzlezenStatus
        End Get

    End Property

    Private Sub bGridPrik_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles bGridPrik.KeyPress
        If Kopce.EnterEKakoCharUslovno(e.KeyChar) Then

            Call SmestiVoTxt(bGridPrik.CurrentRowIndex)
            e.Handled = True
        ElseIf e.KeyChar = "0" OrElse e.KeyChar = "1" Then
            Dim posTekRow As Integer
            Dim dRedTek As DataRow
            Dim lSifraOe As String
            Dim lBrLista As String
            posTekRow = bGridPrik.CurrentRowIndex
            ' A negative index means the grid has no current row.
            If posTekRow < 0 Then Exit Sub
            dRedTek = dsDokStav.Tables(BazaPopisCE.ImeTabelaVoDataSet).Rows(posTekRow)
            If dRedTek Is Nothing Then Exit Sub

            With dRedTek

                lSifraOe = .Item("Sifra_Oe").ToString
                lBrLista = .Item("Broj_Lista").ToString
                If Konv.ObjVoInt(lSifraOe) > 0 Then
                    If e.KeyChar = "0" Then
                        If BazaPopisCE.OznaciPrenesen(lBrLista, "N") Then
                            .Item("Prenesen") = "N"
                        End If
                    Else
                        If BazaPopisCE.OznaciPrenesen(lBrLista, "D") Then
                            .Item("Prenesen") = "D"
                        End If
                    End If
                End If
            End With
            dRedTek = Nothing
        End If


    End Sub
    Private Sub ObeleziIzbran(ByVal Sifra_Oe As String, ByVal Broj_Lista As String)
        Exit Sub


    End Sub

    Private Sub GridPrik_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles bGridPrik.MouseUp
        ' Only a click that lands on a data cell selects a document. Clicks on headers or empty
        ' space are ignored.
        Dim curRowCol As DataGrid.HitTestInfo = bGridPrik.HitTest(e.X, e.Y)
        If curRowCol.Type = DataGrid.HitTestType.Cell Then
            Dim wRowClickIndex As Integer = curRowCol.Row
            Call SmestiVoTxt(wRowClickIndex)
        End If

    End Sub

    Private Sub GridPrik_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles bGridPrik.KeyUp
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.F23 Then
            Call SmestiVoTxt(bGridPrik.CurrentRowIndex)
        ElseIf e.KeyCode = Keys.Escape Then
            RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Nazad)
        End If
    End Sub


    ''' <summary>
    ''' Reads Sifra_Oe and Broj_Lista from the chosen row. It then calls the three-argument ZemiStr
    ''' overload to fill a PopisPolinja record and hands that record to listeners through
    ''' IzbranDokr.
    ''' </summary>
    Private Sub SmestiVoTxt(ByVal wRed As Integer)
        If wRed < 0 Then Exit Sub

        Dim dRedVoTabIzbran As DataRow
        dRedVoTabIzbran = dsDokStav.Tables(BazaPopisCE.ImeTabelaVoDataSet).Rows(wRed)

        Dim lSifraOe As String
        Dim lBrLista As String

        lSifraOe = dRedVoTabIzbran("Sifra_Oe").ToString
        lBrLista = dRedVoTabIzbran("Broj_Lista").ToString

        Dim lPopPols As BazaPopisCE.PopisPolinja
        Call BazaPopisCE.ZemiStr(lSifraOe, lBrLista, lPopPols)
        RaiseEvent IzbranDokr(lPopPols)

    End Sub

    Private Sub pnlIzberiDok_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        bGridPrik.Focus()
    End Sub


    Private Sub cmdOdPocetok_Kliknat() Handles cmdOdPocetok.Kliknat
        Call OdiVoRed(0)
    End Sub
    Private Sub cmdNaKraj_Kliknat() Handles cmdNaKraj.Kliknat
        ' On an empty table this passes −1, which OdiVoRed rejects.
        Call OdiVoRed(dsDokStav.Tables(BazaPopisCE.ImeTabelaVoDataSet).Rows.Count - 1)
    End Sub

    Private Sub cmdOdberi_Kliknat() Handles cmdOdberi.Kliknat
        Call SmestiVoTxt(bGridPrik.CurrentRowIndex)
    End Sub

    Private Sub cmdNazad_Kliknat() Handles cmdNazad.Kliknat
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Nazad)
    End Sub

    Private Sub OdiVoRed(ByVal wRed As Integer)
        If wRed < 0 Then Exit Sub
        Call ResiTekovnaStavka(wRed)
    End Sub

    ''' <summary>
    ''' Any exception from setting the current row is swallowed, so an out-of-range index leaves the
    ''' selection unchanged.
    ''' </summary>
    Private Sub ResiTekovnaStavka(ByVal wRed As Integer)
        If wRed >= 0 Then
            Try
                bGridPrik.CurrentRowIndex = wRed
                bGridPrik.Focus()
            Catch

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Lets the owner trigger the same back navigation that Escape gives.
    ''' </summary>
    Public Sub ForsEscape()
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Nazad)
    End Sub

End Class
