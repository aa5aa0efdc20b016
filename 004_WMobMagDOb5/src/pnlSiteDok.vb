''' <summary>
''' Shows a grid of documents fetched from the database and lets the user pick one or leave. The
''' constructor stores the filter values and calls DrugoInic. DrugoInic builds the buttons and the
''' grid, prepares dtPrik with one blank row and binds it. It then calls ZemiDokumenti, which runs a
''' stored procedure and passes the result set to NapolniStavki to fill dtPrik. A click, Enter or
''' the confirm button raises IzbranDok with the chosen row's keys; Escape raises BaraIzlez with
''' Nazad and the exit button raises it with Kraj.
''' </summary>
Public Class pnlSiteDok
    Inherits OpstPanel


#Region " Windows Form Designer generated code "

    Public Sub New(ByVal VoForma As OpstForm, ByVal wDenoviNanazad As Int32, ByVal wBrOe As Int32, ByVal wSifNar As Int32)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        bVoForma = VoForma
        ' The filter values must be stored before DrugoInic runs, because DrugoInic ends by
        ' querying the database with them.
        bDenoviNanazad = wDenoviNanazad
        bBrOe = wBrOe
        bSifDok = wSifNar
        DrugoInic()
    End Sub

    'UserControl1 overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            'Tuka ne ne zatvoraj ja forava pred smenuvanje
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' The containing form handles this to close or step back; Nazad comes from Escape and Kraj
    ''' from the exit button.
    ''' </summary>
    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)
    ''' <summary>
    ''' Carries the three key columns of the chosen row as strings, taken from the hidden columns of
    ''' dtPrik.
    ''' </summary>
    Public Event IzbranDok(ByVal SifraOE As String, ByVal SifraDok As String, ByVal BrojDok As String)

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        '
        'pnlSiteNaracki
        '
        Me.Text = "pnlSiteNaracki"

    End Sub

#End Region
#Region " Procedura za pocetok "
    Private WithEvents cmdPotvrdi As OpstButtonLok
    Private WithEvents cmdIzlez As OpstButtonLok

    Private WithEvents bGridPrik As DataGridTenok
    ''' <summary>
    ''' Holds the raw first table of the last query; SmestiVoTxt and BrStavki use its row count to
    ''' tell whether real data was loaded.
    ''' </summary>
    Private dtDok As New DataTable
    Private dtPrik As New DataTable("Dokr")
    Private bIzlezenStatus As frmGlavna.IzlezniStatusi

    Private bVoForma As OpstForm
    Private bDenoviNanazad As Int32
    Private bBrOe As Int32
    Private bSifDok As Int32
#End Region
#Region " DrugoInic "
    Private Sub DrugoInic()

        cmdIzlez = New OpstButtonLok(Me, 130, 205, 105, 35, "k-vratise")
        cmdPotvrdi = New OpstButtonLok(Me, 10, 205, 105, 35, "k-potvrdi")

        bGridPrik = New DataGridTenok
        Controls.Add(bGridPrik)
        bGridPrik.Location = New Point(0, 0)

        ' Fills the screen width and stops 5 pixels above the buttons, whose top is 205, so the
        ' grid is 200 pixels high.
        bGridPrik.Size = New Size(Screen.PrimaryScreen.WorkingArea.Width, cmdIzlez.Top - 5)

        Dim ts As New System.Windows.Forms.DataGridTableStyle
        ' Must equal the TableName given to dtPrik ("Dokr"), or the column styles below are not
        ' applied.
        ts.MappingName = "Dokr"

        ' Only these five columns get styles, so Sifra_OE, Sifra_Dok and Broj_Dok stay off screen
        ' but remain in each row for SmestiVoTxt.
        UnvGrid.DodajStilKolona("TipDok", "k-broj-dok", 62, ts)
        UnvGrid.DodajStilKolona("Datum_Dok", "k-datum", 48, ts)
        UnvGrid.DodajStilKolona("ImeKup", "k-ime", 145, ts)
        UnvGrid.DodajStilKolona("Sifra_Kup", "k-krt-sifra-dob", 50, ts)
        UnvGrid.DodajStilKolona("Sifra_Pat", "k-komercijalist", 50, ts)

        bGridPrik.TableStyles.Add(ts)

        PodgotviDtPrik()

        bGridPrik.DataSource = dtPrik

        ZemiDokumenti()
    End Sub
#End Region
#Region " PodgotviDtPrik "
    Private Sub PodgotviDtPrik()

        DodajKolona("TipDok")
        DodajKolona("Datum_Dok")
        DodajKolona("Sifra_Kup")
        DodajKolona("ImeKup")
        DodajKolona("Sifra_Pat")
        DodajKolona("Sifra_OE")
        DodajKolona("Sifra_Dok")
        DodajKolona("Broj_Dok")

        ' The blank row shows an empty grid until data arrives; NapolniStavki clears it, and it
        ' stays if the query fails.
        DodajRedicaDtPrik("", "", "", "", "", "", "", "")

    End Sub
#End Region
#Region " DodajRedicaDtPrik "
    Private Sub DodajRedicaDtPrik(ByVal sTipDok As String, ByVal sDatumDok As String, ByVal sSifraKup As String, ByVal sImeKup As String, _
                                 ByVal sSifra_Pat As String, ByVal sSifOE As String, ByVal sSifra_Dok As String, ByVal sBroj_Dok As String)

        ' Values are placed by position, so this array order must match the order of the
        ' DodajKolona calls in PodgotviDtPrik.
        dtPrik.Rows.Add(New Object() {sTipDok, sDatumDok, sSifraKup, sImeKup, sSifra_Pat, sSifOE, sSifra_Dok, sBroj_Dok})

    End Sub
#End Region
#Region " DodajKolona "
    Private Sub DodajKolona(ByVal Ime As String)
        ' Every display column is a string, so dates and codes are formatted before they are
        ' added.
        Dim wDc As New DataColumn(Ime, Type.GetType("System.String"))
        dtPrik.Columns.Add(wDc)
    End Sub
#End Region
#Region " ZemiDokumenti "
    Private Sub ZemiDokumenti()

        Try
            Dim sqlKomm As New SqlClient.SqlCommand

            With sqlKomm
                Dim sqlCon As New SqlClient.SqlConnection
                Dim sqlAdap As New SqlClient.SqlDataAdapter
                Dim SQLData As New DataSet()

                ' Exit Sub inside the Try still runs the Finally block, so the close call happens
                ' even when connecting fails.
                If Not UnvSQL.KonektirajSeServer(sqlCon, False) Then Exit Sub 'konektiraj
                .Connection = sqlCon

                .CommandType = CommandType.StoredProcedure
                .CommandText = "sp_Pregl_TekDok"
                .Parameters.Clear()
                ' A zero for the unit or document code becomes DBNull, which sends no value for
                ' that filter.
                .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Oe", IIf(bBrOe <> 0, bBrOe, DBNull.Value)))
                .Parameters.Add(New SqlClient.SqlParameter("@ListaTipDok", IIf(bSifDok <> 0, bSifDok, DBNull.Value)))
                If TekKomint = "" Then
                    .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Kup", DBNull.Value))
                Else
                    .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Kup", TekKomint))
                End If
                ' The start-date parameter is added only for a nonzero day count; for example, 7
                ' passes today minus 7 days.
                If bDenoviNanazad <> 0 Then .Parameters.Add(New SqlClient.SqlParameter("@Datum_Dok_Od", DateTime.Today.AddDays(-bDenoviNanazad)))

                sqlAdap.SelectCommand = sqlKomm
                sqlAdap.Fill(SQLData)
                NapolniStavki(SQLData)
                SQLData = Nothing
            End With
        Catch ex As SqlClient.SqlException
            ' Errors are shown to the user and not rethrown, so the panel stays open with the
            ' blank placeholder row.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "SQL Exception")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Exception")
        Finally
            ' The connection was made without the keep option, so it is closed here too.
            UnvSQL.ZatvoriServerSQL(False, False)
        End Try
    End Sub
#End Region
#Region " NapolniStavki "
    Private Sub NapolniStavki(ByRef OdDs As DataSet)
        ' Keeps the raw table so that later row-count checks reflect the query result and not the
        ' display table.
        dtDok = OdDs.Tables(0)
        dtDok.AcceptChanges()
        dtPrik.Rows.Clear()
        dtPrik.AcceptChanges()

        Dim wSifOe As String
        Dim wSifDok As String
        Dim wBrojDok As String
        Dim wLink As String
        Dim wGlRealiz As String
        Dim wDatumDok As String
        Dim wDatum As Date
        Dim wNacinZatv As String
        Dim wSifraKup As String
        Dim wImeKup As String
        Dim wSifraPat As String

        For Each r As DataRow In OdDs.Tables(0).Rows

            wSifOe = Konv.ObjVoStr(r.Item("Sifra_OE"))
            wSifDok = Konv.ObjVoStr(r.Item("Sifra_Dok"))
            wBrojDok = Konv.ObjVoStr(r.Item("Broj_Dok"))
            ' Builds the visible document label; Sifra_OE 1, Sifra_Dok 20 and Broj_Dok 345 give
            ' "1-20/345".
            wLink = wSifOe & "-" & wSifDok & "/" & wBrojDok
            wGlRealiz = Konv.ObjVoStr(r.Item("Realiziran")).Trim
            wNacinZatv = Konv.ObjVoStr(r.Item("NacinZatv"))
            wDatum = Konv.ObjVoDate(r.Item("Datum_Dok"))
            ' Joins day, month and the last two digits of a four-digit year with dots; each part
            ' passes through TekProm.SrediSifra with length 2.
            wDatumDok = TekProm.SrediSifra(wDatum.Day.ToString, 2) & "." & _
                        TekProm.SrediSifra(wDatum.Month.ToString, 2) & "." & _
                        TekProm.SrediSifra(wDatum.Year.ToString.Substring(2, 2), 2)
            wSifraKup = Konv.ObjVoStr(r.Item("Sifra_Kup"))
            wImeKup = Konv.ObjVoStr(r.Item("ImeKup"))
            wSifraPat = Konv.ObjVoStr(r.Item("Sifra_Pat"))

            DodajRedicaDtPrik(wLink, wDatumDok, wSifraKup, wImeKup, wSifraPat, wSifOe, wSifDok, wBrojDok)

        Next

    End Sub
#End Region
#Region " ProvRealMoze "
    Private Function ProvRealMoze(ByVal wGlavaReal As String, ByVal wNacinZatv As String) As Boolean

        ' Returns True only when the value is empty or "N"; any other value returns False. The
        ' second argument is not read.
        If wGlavaReal <> "" AndAlso wGlavaReal <> "N" Then
            Return False
        End If
        Return True

    End Function
#End Region
#Region " GridPrik "
    Private Sub GridPrik_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles bGridPrik.MouseUp
        Dim hti As DataGrid.HitTestInfo = bGridPrik.HitTest(e.X, e.Y)

        ' Only clicks on a data cell count, so clicks on headers or empty space do nothing.
        If hti.Type = DataGrid.HitTestType.Cell Then
            Dim rowClicked As Integer = hti.Row
            SmestiVoTxt(rowClicked)
        End If

    End Sub

    Private Sub GridPrik_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles bGridPrik.KeyUp
        If Kopce.EnterE(e.KeyCode) Then
            SmestiVoTxt(bGridPrik.CurrentRowIndex)
        ElseIf Kopce.EscapeE(e.KeyCode) Then
            RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Nazad)
        End If
    End Sub
#End Region
#Region " SmestiVoTxt "
    Private Sub SmestiVoTxt(ByVal wRed As Int32)

        ' With no rows in dtDok, the grid holds at most the blank placeholder, so no event is
        ' raised for it.
        If wRed < 0 OrElse dtDok.Rows.Count = 0 Then Exit Sub

        Dim wSifOe As String
        Dim wSifDok As String
        Dim wBrojDok As String

        ' The row is taken from the grid's current row through the DefaultView, so wRed only gates
        ' the call. The values come from the hidden key columns.
        Dim rRow As DataRowView = CType(bGridPrik.DataSource, System.Data.DataTable).DefaultView.Item(bGridPrik.CurrentRowIndex)
        wSifOe = Konv.ObjVoStr(rRow.Item("Sifra_OE"))
        wSifDok = Konv.ObjVoStr(rRow.Item("Sifra_Dok"))
        wBrojDok = Konv.ObjVoStr(rRow.Item("Broj_Dok"))


        RaiseEvent IzbranDok(wSifOe, wSifDok, wBrojDok)

    End Sub
#End Region
#Region " Property "
    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return Me.bIzlezenStatus
        End Get
    End Property
#End Region
#Region " pnlIzberiDok_GotFocus "
    Private Sub pnlIzberiDok_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        ' Passes focus to the grid so that Enter and Escape reach GridPrik_KeyUp straight away.
        bGridPrik.Focus()
    End Sub
#End Region
#Region " cmdIzlez_Kliknat "
    Private Sub cmdIzlez_Kliknat() Handles cmdIzlez.Kliknat
        CistoPonisti()
    End Sub
#End Region
#Region " CistoPotvrdi "
    Private Sub CistoPotvrdi()

        Try
            ' Any exception from the lookup is caught and discarded, so confirming with no valid
            ' current row does nothing.
            SmestiVoTxt(bGridPrik.CurrentRowIndex)
        Catch ex As Exception
        End Try

    End Sub
#End Region
#Region " CistoPonisti "
    Private Sub CistoPonisti()
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Kraj)
    End Sub
#End Region
#Region " Selekt_GotFocus "
    Private Sub Selekt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The sender must be a TextBox, or the cast throws.
        With CType(sender, TextBox)
            .SelectAll()
        End With
    End Sub
#End Region
#Region " cmdPotvrdi_Kliknat "
    Private Sub cmdPotvrdi_Kliknat() Handles cmdPotvrdi.Kliknat
        CistoPotvrdi()
    End Sub
#End Region
#Region " BrStavki "
    Public ReadOnly Property BrStavki() As Int32
        Get
            ' Counts rows from the last successful query and is 0 before any load or after a
            ' failed one.
            Return dtDok.Rows.Count
        End Get
    End Property
#End Region

End Class
