''' <summary>
''' Loads orders from SQL Server through the stored procedure sp_Pregl_TekNar, shows the ones whose
''' Realiziran value is blank or "N" in a grid, and raises IzbranaNaracka with the chosen row's
''' three keys, or BaraIzlez to leave. The constructor stores the filters, then DrugoInic builds the
''' buttons and the grid, prepares the display table through PodgotviDtPrik and loads data through
''' ZemiNaracki and NapolniStavki. dtNaracki keeps the raw result, while dtPrik holds the formatted
''' rows the grid binds to, with key columns kept for the selection.
''' </summary>
Public Class pnlSiteNaracki
    Inherits OpstPanel

    Private bIzlezenStatus As frmGlavna.IzlezniStatusi
    Private bVoForma As OpstForm
    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)
    Public Event IzbranaNaracka(ByVal SifraOE As String, ByVal SifraNar As String, ByVal BrojNar As String)
    Private WithEvents cmdPotvrdi As OpstButtonLok
    Private WithEvents cmdIzlez As OpstButtonLok
    Private WithEvents bGridPrik As DataGridTenok
    ''' <summary>
    ''' Replaced by the raw result table in NapolniStavki, so BrStavki and the guard in SmestiVoTxt
    ''' count every returned order, including ones filtered out of the grid.
    ''' </summary>
    Private dtNaracki As New DataTable()
    ''' <summary>
    ''' The table name "Naracki" must equal the table style's MappingName, or the grid ignores the
    ''' style.
    ''' </summary>
    Private dtPrik As New DataTable("Naracki")
    Private bDenoviNanazad As Integer
    Private bBrOe As Integer
    Private bSifNar As Integer
    Private bSamoNeReal As String = ""

    Public Sub New(ByVal VoForma As OpstForm, ByVal wDenoviNanazad As Integer, ByVal wBrOe As Integer, ByVal wSifNar As Integer, ByVal wSamoNereal As String)
        MyBase.New()
        'ova treba da stoi tuka
        InitializeComponent()
        bVoForma = VoForma
        bDenoviNanazad = wDenoviNanazad
        bBrOe = wBrOe
        bSifNar = wSifNar
        bSamoNeReal = wSamoNereal
        ' Must run after the fields are set, because it queries the server straight away using
        ' them.
        DrugoInic()
    End Sub

    'Dispose treba da go overrajdne sekoj opsto korisnicki panel dodaden na wFormi
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Text = "pnlSiteNaracki"
    End Sub

    Private Sub DrugoInic()
        cmdIzlez = New OpstButtonLok(Me, 130, 205, 105, 35, "k-vratise")
        cmdPotvrdi = New OpstButtonLok(Me, 10, 205, 105, 35, "k-potvrdi")

        bGridPrik = New DataGridTenok
        Me.Controls.Add(bGridPrik)
        bGridPrik.Location = New Point(0, 0)
        ' The grid spans the working-area width and stops 5 pixels above the buttons, giving a
        ' height of 205 - 5 = 200, so cmdIzlez must exist before this line.
        bGridPrik.Size = New Size(Screen.PrimaryScreen.WorkingArea.Width, cmdIzlez.Top - 5)

        Dim ts1 As New DataGridTableStyle
        ' With a matching style the grid shows only the five styled columns, so Sifra_OE,
        ' Sifra_Nar and Broj_Nar stay hidden but remain readable in SmestiVoTxt.
        ts1.MappingName = "Naracki"

        ' The TipNar column actually holds the composed order number built in NapolniStavki.
        UnvGrid.DodajStilKolona("TipNar", "k-broj-nar", 52, ts1)
        UnvGrid.DodajStilKolona("Datum_Nar", "k-datum", 48, ts1)
        UnvGrid.DodajStilKolona("ImeKup", "k-ime", 145, ts1)
        UnvGrid.DodajStilKolona("Sifra_Kup", "k-krt-sifra-dob", 50, ts1)
        UnvGrid.DodajStilKolona("Sifra_Pat", "k-komercijalist", 50, ts1)

        bGridPrik.TableStyles.Add(ts1)
        PodgotviDtPrik()

        bGridPrik.DataSource = dtPrik
        ZemiNaracki()
    End Sub

    Private Sub PodgotviDtPrik()
        DodajKolona("TipNar")
        DodajKolona("Datum_Nar")
        DodajKolona("Sifra_Kup")
        DodajKolona("ImeKup")
        DodajKolona("Sifra_Pat")
        DodajKolona("Sifra_OE")
        DodajKolona("Sifra_Nar")
        DodajKolona("Broj_Nar")
        ' A blank placeholder row shows before loading, and NapolniStavki clears it.
        DodajRedicaDtPrik("", "", "", "", "", "", "", "")
    End Sub

    Private Sub DodajRedicaDtPrik(ByVal sTipNar As String, ByVal sDatumNar As String, ByVal sSifraKup As String, ByVal sImeKup As String, _
                                  ByVal sSifra_Pat As String, ByVal sSifOE As String, ByVal sSifra_Nar As String, ByVal sBroj_Nar As String)
        With dtPrik.Rows
            ' Values are added by position, so their order must match the DodajKolona calls in
            ' PodgotviDtPrik, not the grid's column order.
            .Add(sTipNar, sDatumNar, sSifraKup, sImeKup, sSifra_Pat, sSifOE, sSifra_Nar, sBroj_Nar)
        End With
    End Sub

    Private Sub DodajKolona(ByVal Ime As String)
        ' Every column is a string, so dates arrive here already formatted as text.
        Dim dc As DataColumn = New DataColumn(Ime, System.Type.GetType("System.String"))
        dtPrik.Columns.Add(dc)
    End Sub

    Private Sub ZemiNaracki()
        Try
            Dim CmdZemiNar As New SqlClient.SqlCommand
            With CmdZemiNar
                Dim sqlCon As New SqlClient.SqlConnection
                Dim Da1 As New SqlClient.SqlDataAdapter
                Dim dsNar As New DataSet
                ' If the connection fails, the query is skipped, but the Finally block still runs
                ' its close call.
                If Not (KonektirajSeServer(sqlCon, False)) Then Exit Sub
                'Dodadeno na 18.02.2014
                .Connection = sqlCon
                .CommandType = CommandType.StoredProcedure
                .CommandText = "sp_Pregl_TekNar"
                .Parameters.Clear()
                ' A zero value sends DBNull instead of the number. IIf evaluates both branches and
                ' returns an Object.
                .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Oe", IIf(bBrOe <> 0, bBrOe, DBNull.Value)))
                .Parameters.Add(New SqlClient.SqlParameter("@ListaTipNar", IIf(bSifNar <> 0, bSifNar, DBNull.Value)))
                'Prezema bas ona naracka koja sto po nekoj nacin bila pretsedno
                'podgotvuvana, pregenerirana i tuka vo site se smeta i realizacijata
                If TekKomint = "" Then
                    ' With no current customer in TekKomint, the customer parameter is sent as
                    ' DBNull.
                    .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Kup", DBNull.Value))
                Else
                    .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Kup", TekKomint))
                End If
                'Da ponudi naracki po nekolku denovi, 
                'ili pak site do datum za naredniot den
                'pa tuka se ogranicuva vremeto (= preku kolku dena da gi zema naracki)
                If bDenoviNanazad <> 0 Then
                    ' For example, with 3 days back and today the 10th, @Datum_Nar_Od becomes the
                    ' 7th. With zero, the parameter is left out entirely.
                    .Parameters.Add(New SqlClient.SqlParameter("@Datum_Nar_Od", Date.Today.AddDays(-bDenoviNanazad)))
                End If
                Da1.SelectCommand = CmdZemiNar
                Da1.Fill(dsNar)

                ' Any failure in Fill lands in the handlers below, shows a message box and leaves
                ' the grid as it was.
                NapolniStavki(dsNar)
            End With
        Catch ex As SqlClient.SqlException
            MsgBox(ex.Message, MsgBoxStyle.Critical, "SQL Exception")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Exception")
        Finally
            ' The connection was made without the keep option, so it is closed here too.
            UnvSQL.ZatvoriServerSQL(False, False)
        End Try
    End Sub

    Private Sub NapolniStavki(ByRef OdDs As DataSet)
        ' Keeps the unfiltered result before the loop drops realized orders.
        dtNaracki = OdDs.Tables(0)
        dtNaracki.AcceptChanges()
        dtPrik.Rows.Clear()
        dtPrik.AcceptChanges()
        For Each r As DataRow In OdDs.Tables(0).Rows
            Dim vSifOE As String = ObjVoStr(r("Sifra_OE"))
            Dim vSifNar As String = ObjVoStr(r("Sifra_Nar"))
            Dim vBrNar As String = ObjVoStr(r("Broj_Nar"))
            ' For example, Sifra_OE 2, Sifra_Nar 15 and Broj_Nar 340 give "2-15/340".
            Dim vPrikBrNar As String = vSifOE & "-" & vSifNar & "/" & vBrNar
            Dim vGlRealiz As String = ObjVoStr(r("Realiziran")).Trim 'Ova treba da go proverat za sekoja StrGl
            Dim vNacinZatv As String = ObjVoStr(r("NacinZatv"))
            If ProvRealMoze(vGlRealiz, vNacinZatv) Then
                Dim vDatum As Date = ObjVoDate(r("Datum_Nar"))
                ' Joins day, month and the last two characters of the year with dots. For 2014,
                ' Substring(2, 2) yields "14".
                Dim vPrikDatNar As String = SrediSifra(vDatum.Day.ToString, 2) & "." & _
                                             SrediSifra(vDatum.Month.ToString, 2) & "." & _
                                             SrediSifra(vDatum.Year.ToString.Substring(2, 2), 2)
                Dim vSifKup As String = ObjVoStr(r("Sifra_Kup"))
                Dim vImeKup As String = ObjVoStr(r("ImeKup"))
                Dim vSifPat As String = ObjVoStr(r("Sifra_Pat"))
                DodajRedicaDtPrik(vPrikBrNar, vPrikDatNar, vSifKup, vImeKup, vSifPat, vSifOE, vSifNar, vBrNar)
            End If
        Next
    End Sub

    Private Function ProvRealMoze(ByVal wGlavaReal As String, ByVal wNacinZatv As String) As Boolean
        ' Only a trimmed Realiziran of "" or "N" passes. wNacinZatv is not consulted.
        If wGlavaReal = "" OrElse wGlavaReal = "N" Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub GridPrik_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles bGridPrik.MouseUp
        ' The hit test limits selection to clicks on a cell, so headers and empty grid space do
        ' nothing.
        Dim hti As DataGrid.HitTestInfo = bGridPrik.HitTest(e.X, e.Y)
        If hti.Type = DataGrid.HitTestType.Cell Then
            Dim Red As Integer = hti.Row
            SmestiVoTxt(Red)
        End If
    End Sub

    Private Sub GridPrik_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles bGridPrik.KeyUp
        ' Enter selects the current row, and Escape asks to go back with Nazad, whereas the exit
        ' button sends Kraj.
        If EnterE(e.KeyCode) Then
            SmestiVoTxt(bGridPrik.CurrentRowIndex)
        ElseIf EscapeE(e.KeyCode) Then
            RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Nazad)
        End If
    End Sub

    Private Sub SmestiVoTxt(ByVal wRed As Integer)
        ' Returns when the row index is negative or the procedure returned no orders.
        If wRed < 0 OrElse dtNaracki.Rows.Count = 0 Then Exit Sub
        ' The keys come from the grid's current row through the table's DefaultView, so wRed
        ' serves only the negative check above.
        Dim rRow As DataRowView = DirectCast(bGridPrik.DataSource, DataTable).DefaultView.Item(bGridPrik.CurrentRowIndex)
        Dim vSifOE As String = ObjVoStr(rRow("Sifra_OE"))
        Dim vSifNar As String = ObjVoStr(rRow("Sifra_Nar"))
        Dim vBrNar As String = ObjVoStr(rRow("Broj_Nar"))
        RaiseEvent IzbranaNaracka(vSifOE, vSifNar, vBrNar)
    End Sub

    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property

    Private Sub pnlIzberiDok_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        ' Passes focus to the grid so Enter and Escape reach its KeyUp handler.
        bGridPrik.Focus()
    End Sub

    Private Sub cmdIzlez_Kliknat() Handles cmdIzlez.Kliknat
        CistoPonisti()
    End Sub

    Private Sub CistoPotvrdi()
        ' Any exception during selection is swallowed, so confirming on a bad row does nothing.
        Try
            SmestiVoTxt(bGridPrik.CurrentRowIndex)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CistoPonisti()
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Kraj)
    End Sub

    Private Sub Selekt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Txt As TextBox = DirectCast(sender, TextBox)
        Txt.SelectAll()
    End Sub

    Private Sub cmdPotvrdi_Kliknat() Handles cmdPotvrdi.Kliknat
        CistoPotvrdi()
    End Sub

    Public ReadOnly Property BrStavki() As Integer
        Get
            ' Counts every order the procedure returned, not only the rows shown in the grid.
            Return dtNaracki.Rows.Count
        End Get
    End Property
End Class
