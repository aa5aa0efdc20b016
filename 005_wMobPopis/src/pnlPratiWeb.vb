' Sends locally stored inventory lists to a central server and then compacts the local database.
' The user first connects, either straight to the server or through the web service chosen by
' chkTipPrak, which sets the target inventory id in bIDPopis. The first press of cmdPocni reads
' unsent headers and lines from the local SQL CE database and sends them. It then records a
' per-list result row in dsPopRez, marks the sent lists locally and raises ZapisiLog with the
' accumulated log text. After a successful send, bBrisi switches cmdPocni so its next press
' compacts the local database instead.
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe
Imports USICF.CFKonstanti

Partial Public Class pnlPratiWeb
    Inherits OpstPanel

    ''' <summary>
    ''' Name given to the result table by PopolniProblemi; the grid's column style maps to it, so
    ''' the style only applies once that rename has happened.
    ''' </summary>
    Private Const ImeTabelaRez As String = "TabRezPopis"
    Private WithEvents bGridPrik As DataGrid
    Private dsPopRez As DataSet
    Private tblPop As DataTable
    ''' <summary>
    ''' False while cmdPocni sends lists; set True after a successful send so the next press of the
    ''' same button compacts the local database instead.
    ''' </summary>
    Private bBrisi As Boolean = False
    Private bIzlezenStatus As frmGlavna.IzlezniStatusi
    Private bVoForma As OpstForm
    ''' <summary>
    ''' Text built up during one send by PratiDokumenti and PopolniGrid, cleared before each send
    ''' and handed out through ZapisiLog and Log.
    ''' </summary>
    Private TextLog As String
    ''' <summary>
    ''' Collects a "popis:" line whenever PopolniGrid finds lists that were not entered or came back
    ''' with status "P"; raised with ZapisiLog.
    ''' </summary>
    Private NeVns As String
    ''' <summary>
    ''' Raised with Nazad when the exit button is pressed; the host decides how to leave.
    ''' </summary>
    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)

    ''' <summary>
    ''' Raised once after a successful send, carrying the log text and the not-entered summary.
    ''' </summary>
    Public Event ZapisiLog(ByVal TextLog As String, ByVal NeVneseni As String)
    Private txtOrgEd As OpstParLblTxt
    Private txtDatum As OpstParLblTxtDate
    Private txtStatus As OpstParLblTxt
    Private txtVneseni As OpstParLblTxt
    Private txtKolkuDena As OpstParLblTxtOpis
    Private lblNaslovGreska As OpstLbl

    Private WithEvents txtKorisnik As OpstParLblTxt
    Private WithEvents txtPwd As OpstParLblTxt

    Private WithEvents cmdPocni As OpstButtonLok
    Private WithEvents cmdPovrziSe As OpstButtonLok
    Private WithEvents cmdIzlez As OpstButtonLok

    Private chkTipPrak As OpstCheckBox

    ''' <summary>
    ''' Shared across instances, so a new panel starts with the password last typed in any panel of
    ''' this type.
    ''' </summary>
    Private Shared bPoslPwd As String = ""
    ''' <summary>
    ''' Set once a direct SQL connection to modPrv.cnSrv has succeeded, so the direct send path
    ''' skips reconnecting.
    ''' </summary>
    Private bPovrzan As Boolean = False
    ''' <summary>
    ''' Server id of the inventory that the lines are sent into; set by the connect step, and the
    ''' direct send refuses to run while it is below 1.
    ''' </summary>
    Private bIDPopis As Integer = 0

    Public Sub New(ByVal VoForma As OpstForm)
        MyBase.New()

        InitializeComponent()
        bVoForma = VoForma

        ' The result DataSet must exist before DrugoInic, which binds the grid to it.
        InicDataSet()
        DrugoInic()
    End Sub

    Private Sub DrugoInic()

        bGridPrik = New DataGrid()
        MyBase.Controls.Add(bGridPrik)
        bGridPrik.Location = New System.Drawing.Point(5, 100)
        bGridPrik.Size = New System.Drawing.Size(215, 50)

        ' Column widths 25+40+15+85 = 165 fit inside the grid's 215 pixel width.
        With bGridPrik
            Dim SrcTableStyle As New DataGridTableStyle
            SrcTableStyle.MappingName = pnlPratiWeb.ImeTabelaRez
            UnvGrid.DodajStilKolona("Sifra_OE", "k-krt-orged", 25, SrcTableStyle)
            UnvGrid.DodajStilKolona("Broj_Lista", "k-broj", 40, SrcTableStyle)
            UnvGrid.DodajStilKolona("Status", "k-krt-status", 15, SrcTableStyle)
            UnvGrid.DodajStilKolona("Opis", "k-opis", 85, SrcTableStyle)
            .TableStyles.Add(SrcTableStyle)
            .DataSource = dsPopRez.Tables(pnlPratiWeb.ImeTabelaRez)
        End With

        txtStatus = New OpstParLblTxt(Me, 55, 8, 170, ResNasi.Daj("status") + ":")
        txtStatus.Enabled = False
        txtVneseni = New OpstParLblTxt(Me, 55, 30, 170, ResNasi.Daj("vneseni") + ":")
        txtVneseni.Enabled = False

        chkTipPrak = New OpstCheckBox(Me, 10, 15, "", 100, False)
        ' The checkbox starts checked, which selects the web service path, only when the stored
        ' "Kom" setting converts to a number above 0.
        Dim KomDoAdap As Integer = Konv.ObjVoInt(BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("Kom"))
        chkTipPrak.Width = MyBase.Width - 30
        chkTipPrak.Checked = KomDoAdap > 0

        lblNaslovGreska = New OpstLbl(Me, -1, 62, 170, ResNasi.Daj("greski") + ":")
        ' The error caption sits directly above the grid, and the checkbox is stacked 5 pixels
        ' above the caption.
        lblNaslovGreska.Top = bGridPrik.Top - lblNaslovGreska.Height


        chkTipPrak.Text = ResNasi.Daj("tip-prak")
        chkTipPrak.Top = lblNaslovGreska.Top - chkTipPrak.Height - 5



        ' The day-count box starts with "2" but is hidden and is not read anywhere in this panel.
        txtKolkuDena = New OpstParLblTxtOpis(Me, 100, 177, 40, "k-brisi-postari", 90, "k-dena")
        txtKolkuDena.Text = "2"
        txtKolkuDena.Vidliv(False)

        txtOrgEd = New OpstParLblTxt(Me, 65, 157, 30, "k-krt-org-ed")
        txtOrgEd.Enabled = False
        txtOrgEd.Text = modPrv.TekovnaOrgEd

        ' Date stays hidden until a connect step fills it with the inventory's date from the
        ' server.
        txtDatum = New OpstParLblTxtDate(Me, 145, 157, 75, "k-datum", 104)
        txtDatum.Text = DatVre.IscistiOdVremeKakoString(Date.Today)
        txtDatum.Visible = False


        Dim bImeKor As String = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("ImeKor")
        txtKorisnik = New OpstParLblTxt(Me, 65, 182, 46, "k-korisnik")
        txtKorisnik.Text = bImeKor


        ' Prefilled from the shared last password, so after a failed send the user can reconnect
        ' without retyping.
        txtPwd = New OpstParLblTxt(Me, 173, 182, 46, "k-lozinka", 120)
        txtPwd.Text = bPoslPwd
        txtPwd.PasswordChar = "*"c

        ' cmdPovrziSe and cmdPocni share the same position; the code keeps only one of them
        ' visible at a time, swapping them on connect and on failure.
        cmdPovrziSe = New OpstButtonLok(Me, 10, 207, 100, 40, "k-povrzise")

        cmdPovrziSe.BackColor = BojaPovrziSe()

        cmdPocni = New OpstButtonLok(Me, 10, 207, 100, 40, "k-prati")
        cmdPocni.BackColor = BojaAzuriranje()
        cmdPocni.Visible = False

        cmdIzlez = New OpstButtonLok(Me, 120, 207, 100, 40, "k-izlez")
        cmdIzlez.BackColor = BojaIzlez(False)
    End Sub

    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property

    Private Sub pnlIzberiDok_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        txtPwd.Focus()
    End Sub

    ''' <summary>
    ''' With Dodaj the message is appended to the existing status, otherwise it replaces it; either
    ''' way a trailing space is added.
    ''' </summary>
    Private Sub PorStatus(ByVal Poraka As String, ByVal Dodaj As Boolean)
        If Dodaj Then
            txtStatus.Text &= Poraka & " "
        Else
            txtStatus.Text = Poraka & " "
        End If
        ' Lets the label repaint before the long synchronous server or web calls that follow.
        Application.DoEvents()
    End Sub

    Private Sub cmdIzlez_Kliknat() Handles cmdIzlez.Kliknat
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Nazad)
    End Sub



    ''' <summary>
    ''' Two-phase button: before a successful send it sends lists; after one (bBrisi True) it
    ''' compacts the local database and hides itself.
    ''' </summary>
    Private Sub cmdPocni_Kliknat() Handles cmdPocni.Kliknat
        If Not ProveriUserPass() Then
            Exit Sub
        End If

        cmdPocni.Enabled = False

        If bBrisi Then
            ' A failed compaction closes the whole hosting form rather than leaving the panel
            ' open.
            If Not BrisiDokLok() Then
                bVoForma.Close()
            End If
            cmdPocni.Visible = False
            Exit Sub
        End If

        ' Cleared before each send so the log and summary describe only this attempt.
        TextLog = ""
        NeVns = ""

        ' On failure the user has to reconnect or leave.
        If Not PratiDokumenti("P") Then Exit Sub

        ' Reached only after a successful send; the exit button turns light green to show the work
        ' is done.
        cmdIzlez.BackColor = BojaIzlez(True)

        RaiseEvent ZapisiLog(TextLog, NeVns)
        ' From here on the button means compact, and the connection fields are locked so the sent
        ' data cannot be changed afterwards.
        bBrisi = True

        cmdPovrziSe.Visible = False

        txtOrgEd.ReadOnly = True
        txtDatum.ReadOnly = True
        txtKorisnik.ReadOnly = True
        txtPwd.ReadOnly = True

        cmdPocni.Text = ResNasi.UslDaj("k-krt-kompakt")
        cmdPocni.BackColor = BojaKompakt()
        cmdPocni.Enabled = True

        GlavnaForma.PocniNovDokPrazen()
    End Sub

    ''' <summary>
    ''' Reads unsent lists from the local database, sends them by the path chosen by chkTipPrak,
    ''' then fills the grid and log from the results. Sto selects the document kind; the only call
    ''' in this panel passes "P". Returns False when sending fails or any exception occurs, which
    ''' the caller treats as stopping the send.
    ''' </summary>
    Private Function PratiDokumenti(ByVal Sto As String) As Boolean
        Dim daP As New SqlCeDataAdapter
        Dim daPL As New SqlCeDataAdapter
        Dim dsP As New DataSet
        Dim dsLP As New DataSet
        Dim cmmnd As New SqlCeCommand
        Dim ImaVnesen As Integer = 0
        Dim StatusPoradi As String
        Dim OK As Boolean = True

        Dim wSql As String = ""

        Dim STiP As String
        If Sto = "P" Then
            STiP = " popis "
        End If

        Try
            If Sto = "P" Then
                ' A header counts as unsent when Prenesen is NULL or anything other than 'D';
                ' OznaciPrateni later writes 'D' so the same list is not picked up again.
                wSql = "SELECT * FROM ePopis WHERE (Prenesen IS NULL OR Prenesen<>'D') ORDER BY Broj_Lista"
            End If

            With cmmnd
                .Connection = modPrv.cn
                .CommandType = CommandType.Text
                .CommandText = wSql
            End With
            daP.SelectCommand = cmmnd
            ' The headers are filled before the shared command object gets its second query, so
            ' reusing cmmnd for the lines is harmless.
            daP.Fill(dsP)


            If Sto = "P" Then
                ' Lines are restricted by the same unsent condition on their headers and ordered
                ' by list and row, which keeps each list's lines together in row order.
                wSql = "SELECT * FROM ePopListi WHERE PopisID IN (SELECT PopisID FROM ePopis WHERE (Prenesen IS NULL OR Prenesen<>'D')) ORDER BY Broj_Lista,Rbr"
                With cmmnd
                    .Connection = modPrv.cn
                    .CommandType = CommandType.Text
                    .CommandText = wSql
                End With
                daPL.SelectCommand = cmmnd
                daPL.Fill(dsLP)
            End If

            ' With no unsent headers nothing is sent; the grid still shows earlier results and the
            ' log records that there was nothing new.
            ImaVnesen = dsP.Tables(0).Rows.Count
            If ImaVnesen > 0 Then
                ' On the web path the status is cleared afterwards; on the direct path the text
                ' shown before sending is restored.
                If chkTipPrak.Checked Then
                    StatusPoradi = ""
                Else
                    StatusPoradi = txtStatus.Text
                End If
                ' For example 3 headers with 25 lines give "Prakam 3 popis  i 25 st.".
                Dim NovaPoraka As String = "Prakam " & ImaVnesen.ToString & STiP
                If Sto = "P" Then
                    NovaPoraka &= " i " & dsLP.Tables(0).Rows.Count.ToString & " st."
                End If
                Me.PorStatus(NovaPoraka, False)

                If chkTipPrak.Checked Then
                    OK = VnesiPopisVoCenWEB(dsP, dsLP, dsPopRez)
                Else
                    OK = VnesiPopisVoCen(dsP, dsLP, dsPopRez)
                End If

                Me.PorStatus(StatusPoradi, False)

                ' The counts and markings in PopolniGrid run after the send, even when OK is
                ' False.
                Me.PopolniGrid(Sto)
            Else
                If Sto = "P" Then
                    Me.PopolniProblemi()
                End If
                TextLog &= "Nema novi" & STiP & vbNewLine
            End If

            If chkTipPrak.Checked Then
                Me.PorStatus("GOTOVO")
            End If

            ' OK comes from the chosen send method; reaching here without an exception is not
            ' enough on its own.
            PratiDokumenti = OK
        Catch ex As Exception
            MsgBox(ex.Message)
            PratiDokumenti = False
        End Try
    End Function

    ''' <summary>
    ''' Sends all lists in one web service call. The service receives a SQL Server connection string
    ''' built from the stored server address and database name plus the typed user and password,
    ''' along with the date, org unit and the two local datasets. Whatever the call leaves in
    ''' dsPopRez, which is the caller's field passed by reference, is what PopolniGrid reads next.
    ''' </summary>
    Private Function VnesiPopisVoCenWEB(ByVal dsPopis As DataSet, ByVal dsPopListi As DataSet, ByRef dsPopRez As DataSet) As Boolean
        Dim ImeBaza As String = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("ImeBaza")
        Dim IPAdr As String = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("IPAdr")
        Dim OrgED As String
        Dim Datum As Date
        Dim Porak As String

        ' The password is remembered before the call, so it is kept even when the send fails.
        bPoslPwd = txtPwd.Text

        Dim ServStr As String = "server=" & IPAdr & ";database=" & ImeBaza & ";user ID=" & txtKorisnik.Text.Trim() & ";password=" & txtPwd.Text.Trim() & "; Connection Timeout=120"

        Porak = ""


        Dim WebServ As New wMobPopis.wMobTrans.wMobService()

        WebServ.Url = zemiUrl.GetWebServiceUrl

        Datum = Konv.ObjVoDate(txtDatum.Text.Trim())
        OrgED = txtOrgEd.Text
        ' bIDPopis is the inventory id found by the web connect step; Porak carries the service's
        ' error text back for the message box.
        If Not WebServ.VnesiPopisVoCen(ServStr, Datum, OrgED, dsPopRez, dsPopis, dsPopListi, dsPopRez, bIDPopis, Porak) Then
            Me.PorStatus("Greska pri prakjanje!")
            MessageBox.Show("wMobTrans.wMobService" & vbNewLine & Porak)
            ' On failure the panel falls back to the connect state: the send button is hidden,
            ' connect is shown again and focus goes to the password.
            cmdPocni.Visible = False
            cmdPocni.Enabled = True
            cmdPovrziSe.Visible = True
            cmdPovrziSe.Enabled = True
            txtPwd.Focus()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Sends over the direct SQL connection, one list at a time, each in its own transaction. A
    ''' failing list is rolled back and recorded with status "N", and the loop carries on with the
    ''' next list. The function returns False only when connecting fails, no inventory id is set, or
    ''' an error occurs outside the per-list transaction.
    ''' </summary>
    Private Function VnesiPopisVoCen(ByVal dsPopis As DataSet, ByVal dsPopListi As DataSet, ByRef dsPopRez As DataSet) As Boolean
        Dim Trans As SqlTransaction
        Dim cmdVnesPo As SqlCommand
        Dim I As Integer
        Dim J As Integer

        ' Reconnects only when no earlier connect has succeeded in this panel.
        If Not bPovrzan Then
            Dim ImeBaza As String = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("ImeBaza")
            Dim IPAdr As String = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("IPAdr")

            bPoslPwd = txtPwd.Text

            If PovrziSeSrv(modPrv.cnSrv, IPAdr, ImeBaza, txtKorisnik.Text, txtPwd.Text) Then
                bPovrzan = True
            Else
                MessageBox.Show("Ne se povrza so centralna baza")
                Return False
            End If
        End If

        ' bIDPopis is set by the connect step; without it there is no target inventory on the
        ' server.
        If bIDPopis < 1 Then
            MessageBox.Show("Nema vakov popis")
            Return False
        Else
            cmdVnesPo = New SqlCommand()

            Dim Rbr As Integer
            Dim cmmnd As SqlCommand
            Dim PopolnetorNiza() As LPopis

            Try
                Dim VkupnoStavki As Integer = dsPopis.Tables(0).Rows.Count

                ' The array is declared with one spare slot and shrunk inside the loop; with 3
                ' headers it starts with 4 slots and ends with 3 (indexes 0 to 2).
                Dim RbrPopNiza(VkupnoStavki) As Integer

                For I = 0 To (VkupnoStavki - 1)
                    ReDim Preserve RbrPopNiza(I)
                    RbrPopNiza(I) = Convert.ToInt32(dsPopis.Tables(0).Rows(I)("Broj_Lista"))
                Next

                ' Each list's lines are found by a full scan of all local lines, matching on
                ' Broj_Lista.
                For I = 0 To UBound(RbrPopNiza)

                    Dim bTeku As Integer = -1

                    ' Sized to the total line count so any one list fits, then trimmed to the
                    ' matches found; 4 matching lines leave indexes 0 to 3.
                    ReDim PopolnetorNiza(dsPopListi.Tables(0).Rows.Count)
                    For J = 0 To dsPopListi.Tables(0).Rows.Count - 1
                        If Convert.ToInt32(dsPopListi.Tables(0).Rows(J)("Broj_Lista")) = RbrPopNiza(I) Then
                            bTeku = bTeku + 1
                            With PopolnetorNiza(bTeku)
                                .Sifra_Art = Convert.ToString(dsPopListi.Tables(0).Rows(J)("Sifra_Art"))
                                .Kolicina = Convert.ToDecimal(dsPopListi.Tables(0).Rows(J)("Kolic"))
                                ' Row numbers are reassigned from 1 in scan order, ignoring the
                                ' stored Rbr.
                                .Rbr = bTeku + 1
                            End With

                        End If
                    Next

                    ReDim Preserve PopolnetorNiza(bTeku)

                    Rbr = 1

                    cmmnd = New SqlCommand()

                    Try

                        ' Each list commits or rolls back on its own, so a server error affects
                        ' only that list.
                        Trans = cnSrv.BeginTransaction()

                        With cmmnd
                            .Connection = modPrv.cnSrv
                            .CommandText = "sp_ZacuvajLPopis"
                            .CommandType = CommandType.StoredProcedure
                            .Transaction = Trans

                            'Vnesuvanje popolneto na popisot
                            For bTeku = 0 To UBound(PopolnetorNiza)
                                .Parameters.Clear()
                                .Parameters.Add(New SqlParameter("@IDPopis", bIDPopis))
                                .Parameters.Add(New SqlParameter("@Broj", Rbr))
                                .Parameters.Add(New SqlParameter("@Sifra_art", PopolnetorNiza(bTeku).Sifra_Art))
                                .Parameters.Add(New SqlParameter("@Popis", PopolnetorNiza(bTeku).Kolicina))
                                .Parameters.Add(New SqlParameter("@KontrSer", DBNull.Value))
                                .Parameters.Add(New SqlParameter("@TipUred", "W"))
                                .Parameters.Add(New SqlParameter("@Rbr", PopolnetorNiza(bTeku).Rbr))
                                .Parameters.Add(New SqlParameter("@NovNacin", "D"))

                                .Parameters("@Broj").Direction = ParameterDirection.InputOutput

                                .ExecuteNonQuery()
                                If PopolnetorNiza(bTeku).Rbr = 1 Then
                                    Rbr = Convert.ToInt32(.Parameters("@Broj").Value)
                                End If
                            Next
                        End With

                        Trans.Commit()

                        ' The result row records the server list number that the local list went
                        ' into.
                        Me.DodajProblemi(txtOrgEd.Text, RbrPopNiza(I).ToString, "D", "vns.vo lst." & Rbr.ToString)
                    Catch ExTrans As Exception
                        Try
                            ' Errors during rollback are swallowed so the failure is still
                            ' recorded and the next list is tried.
                            Trans.Rollback()
                        Catch ExTrr As Exception
                        End Try
                        Me.DodajProblemi(txtOrgEd.Text, RbrPopNiza(I).ToString, "N", "ne e vnesena")
                    End Try
                Next
            Catch ExC As Exception
                MessageBox.Show(ExC.Message)
                Return False
            End Try
            Return True
        End If
    End Function

    ''' <summary>
    ''' Alternative direct send that saves each list through BazaLPopis objects instead of the
    ''' stored procedure. The inventory id comes from a BazaPopis looked up by date and org unit,
    ''' held in a local that shadows the field. Each list gets the next list number from
    ''' BazaLPopis.SledenBroj.
    ''' </summary>
    Private Function VnesiPopisVoCenST(ByVal dsPopis As DataSet, ByVal dsPopListi As DataSet, ByRef dsPopRez As DataSet) As Boolean
        Dim cmdVnesPo As SqlCommand
        Dim I As Integer
        Dim J As Integer

        If Not bPovrzan Then
            Dim ImeBaza As String = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("ImeBaza")
            Dim IPAdr As String = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("IPAdr")

            bPoslPwd = txtPwd.Text

            If PovrziSeSrv(modPrv.cnSrv, IPAdr, ImeBaza, txtKorisnik.Text, txtPwd.Text) Then
                bPovrzan = True
            Else
                MessageBox.Show("Ne se povrza so centralna baza")
                Return False
            End If

        End If

        Dim PopAZUR As New BazaPopis
        With PopAZUR
            .Datum = Convert.ToDateTime(txtDatum.Text)
            .Sifra_OE = txtOrgEd.Text
        End With
        Dim bIDPopis As Integer = PopAZUR.IDPopis

        If bIDPopis < 1 Then
            MessageBox.Show("Nema vakov popis")
            Return False
        Else
            cmdVnesPo = New SqlCommand()

            Dim PopolnetorNiza() As LPopis
            Dim LPopisAZUR As New BazaLPopis

            Dim iNovBr As Integer

            Dim gResPopis As Greski

            Try
                Dim VkupnoStavki As Integer = dsPopis.Tables(0).Rows.Count

                Dim RbrPopNiza(VkupnoStavki) As Integer

                For I = 0 To (VkupnoStavki - 1)
                    ReDim Preserve RbrPopNiza(I)
                    RbrPopNiza(I) = Convert.ToInt32(dsPopis.Tables(0).Rows(I)("Broj_Lista"))
                Next

                For I = 0 To UBound(RbrPopNiza)

                    Dim bTeku As Integer = -1

                    ReDim PopolnetorNiza(dsPopListi.Tables(0).Rows.Count)
                    For J = 0 To dsPopListi.Tables(0).Rows.Count - 1
                        If Convert.ToInt32(dsPopListi.Tables(0).Rows(J)("Broj_Lista")) = RbrPopNiza(I) Then
                            bTeku = bTeku + 1
                            With PopolnetorNiza(bTeku)
                                .Sifra_Art = Convert.ToString(dsPopListi.Tables(0).Rows(J)("Sifra_Art"))
                                .Kolicina = Convert.ToDecimal(dsPopListi.Tables(0).Rows(J)("Kolic"))
                                ' Unlike VnesiPopisVoCen, this keeps the row numbers stored
                                ' locally.
                                .Rbr = Konv.ObjVoInt(dsPopListi.Tables(0).Rows(J)("Rbr"))
                            End With

                        End If
                    Next

                    ReDim Preserve PopolnetorNiza(bTeku)
                    iNovBr = BazaLPopis.SledenBroj(bIDPopis, modPrv.cnSrv)

                    ' Odnovo is called before each list so values from the previous list do not
                    ' carry over into this one.
                    With LPopisAZUR
                        .Odnovo()
                        .ForsNov = True
                        .Sifra_OE = txtOrgEd.Text
                        .Datum = Convert.ToDateTime(txtDatum.Text)
                        .BrojLista = iNovBr

                        .StavkiLPopis = PopolnetorNiza

                        If .Zacuvaj(gResPopis) Then
                            Me.DodajProblemi(txtOrgEd.Text, RbrPopNiza(I).ToString, "D", "vns.vo lst.")
                        Else
                            Me.DodajProblemi(txtOrgEd.Text, RbrPopNiza(I).ToString, "N", "ne e vnesena")
                        End If
                    End With
                Next
            Catch ExC As Exception
                MessageBox.Show(ExC.Message)
                Return False
            End Try
            Return True
        End If
    End Function

    ''' <summary>
    ''' Binds the grid to a view of the result table that hides rows with status "U". The grid key
    ''' handlers read the grid's DataSource as a DataView, so they depend on this binding.
    ''' </summary>
    Private Sub PopolniProblemi()
        Dim tblVie As New DataView(dsPopRez.Tables(0))
        ' Renaming the table lets the grid's table style, mapped to ImeTabelaRez, apply to it.
        dsPopRez.Tables(0).TableName = ImeTabelaRez
        tblVie.RowFilter = "Status <> 'U'"
        tblVie.RowStateFilter = DataViewRowState.CurrentRows
        bGridPrik.DataSource = tblVie
    End Sub

    ''' <summary>
    ''' Appends a result row to tblPop, the table created in InicDataSet.
    ''' </summary>
    Private Sub DodajProblemi(ByVal SifOE As String, ByVal BrDok As String, ByVal Sts As String, ByVal Opis As String)
        Dim nRed As DataRow
        nRed = tblPop.NewRow
        tblPop.Rows.Add(nRed)
        nRed("Sifra_OE") = SifOE
        nRed("Broj_Lista") = BrDok
        nRed("Status") = Sts
        nRed("Opis") = Opis
    End Sub

    ''' <summary>
    ''' Walks the result rows after a send. Status "N" is counted as not entered; "P" is marked sent
    ''' locally and counted separately; every other status is marked sent and counted as entered. It
    ''' then writes a summary to the log, the status label and the entered list.
    ''' </summary>
    Private Sub PopolniGrid(ByVal Sto As String)
        Dim VnesenPopisB(), VnesenPopisK() As Integer
        Dim VnesenDok As String
        Dim VnesenDokBr As String
        Dim Nepraten As String

        Dim VneseniPop As Integer = 0
        Dim Problemite As String

        If Sto = "P" Then
            PopolniProblemi()
        End If

        Dim BrNeVnes As Integer = 0
        Dim BrPovrat As Integer = 0

        For i As Integer = 0 To dsPopRez.Tables(0).Rows.Count - 1
            Dim Stat As String = Konv.ObjVoStr(dsPopRez.Tables(0).Rows(i)("Status"))
            Dim SifOE As String = Konv.ObjVoStr(dsPopRez.Tables(0).Rows(i)("Sifra_oe"))
            VnesenDok = Konv.ObjVoStr(dsPopRez.Tables(0).Rows(i)("Broj_Lista"))
            Dim Opis As String = Konv.ObjVoStr(dsPopRez.Tables(0).Rows(i)("Opis"))

            If Stat = "N" OrElse Stat = "P" Then
                If Stat = "N" Then
                    BrNeVnes += 1
                Else
                    Me.OznaciPrateni(Sto, VnesenDok)
                    BrPovrat += 1
                End If

                ' Rows are copied into tblPop only when the result table is a different table,
                ' such as one left by the web service. On the direct path the rows are already in
                ' tblPop, and copying them would also grow the table being looped over.
                If Not dsPopRez.Tables(0) Is tblPop Then
                    Me.DodajProblemi(SifOE, VnesenDok, Stat, Opis)
                End If
            Else
                Me.OznaciPrateni(Sto, VnesenDok)
                VneseniPop += 1
                Me.DodajVnesen(Konv.TxtVoInt(VnesenDokBr), VnesenPopisK, VnesenPopisB)
            End If
        Next

        Problemite = "Vns."

        Nepraten = "popis:"

        ' For example, 3 entered, 1 "N" and 2 "P" give "Vns.popis:3 - NeVnes:1 - Post:2".
        Problemite &= Nepraten & VneseniPop.ToString
        TextLog &= Problemite & vbNewLine

        ' NeVns gets the "popis:" line only when something was not entered or came back with "P".
        If BrNeVnes > 0 OrElse BrPovrat > 0 Then
            NeVns &= Nepraten
        End If
        If BrNeVnes > 0 Then
            Problemite &= " - NeVnes:" & BrNeVnes.ToString
        End If
        If BrPovrat > 0 Then
            Problemite &= " - Post:" & BrPovrat.ToString
        End If
        If BrNeVnes > 0 OrElse BrPovrat > 0 Then
            NeVns &= vbNewLine
        End If


        Me.PorStatus(Problemite, True)

        Me.PrikVneseni(VnesenPopisK, VnesenPopisB)
    End Sub

    Public ReadOnly Property Log() As String
        Get
            Return TextLog
        End Get
    End Property

    ''' <summary>
    ''' Writes 'D' into the local Prenesen flag, which takes the list out of the unsent selection in
    ''' PratiDokumenti.
    ''' </summary>
    Private Shared Sub OznaciPrateni(ByVal Sto As String, ByVal BrDok As String)
        BazaPopisCE.OznaciPrenesen(BrDok, "D")
    End Sub


    ''' <summary>
    ''' Appends one entry per code to the entered box: just the count when the code is 0, otherwise
    ''' code:count. For example, codes {0, 5} with counts {3, 2} give "3, 5:2". A Nothing array adds
    ''' nothing.
    ''' </summary>
    Private Sub PrikVneseni(ByVal acSifraDok() As Integer, ByVal acKolkuDok() As Integer)
        Dim VnPoraka As String = ""
        Dim pocniOd As Integer
        Dim Nekolku As Integer

        Nekolku = -1
        If Not acSifraDok Is Nothing Then
            Nekolku = UBound(acSifraDok)
        End If

        For pocniOd = 0 To Nekolku
            If VnPoraka <> "" Then
                VnPoraka &= ", "
            End If
            If acSifraDok(pocniOd) = 0 Then
                VnPoraka &= acKolkuDok(pocniOd).ToString
            Else
                VnPoraka &= acSifraDok(pocniOd).ToString & ":" & acKolkuDok(pocniOd).ToString
            End If
        Next

        txtVneseni.Text &= VnPoraka
    End Sub

    ''' <summary>
    ''' Keeps two parallel arrays of codes and counts. A code not seen before is appended with a
    ''' count of 0, and then its count is incremented. Adding 5, 5, 7 to empty arrays gives codes
    ''' {5, 7} and counts {2, 1}.
    ''' </summary>
    Private Sub DodajVnesen(ByVal SifDok As Integer, ByRef acSifraDok() As Integer, ByRef acKolkuDok() As Integer)
        Dim [iF] As Integer = -1
        If Not acSifraDok Is Nothing Then
            ' Searches only the used length of the array; a Nothing array skips the search and
            ' goes straight to the append.
            [iF] = Array.IndexOf(acSifraDok, SifDok, 0, UBound(acSifraDok) + 1)
        End If
        If [iF] < 0 Then
            Dim iU As Integer
            If acSifraDok Is Nothing Then
                iU = -1
            Else
                iU = UBound(acSifraDok)
            End If

            [iF] = iU + 1
            ReDim Preserve acSifraDok([iF])
            ReDim Preserve acKolkuDok([iF])
            acSifraDok([iF]) = SifDok
        End If
        acKolkuDok([iF]) += 1
    End Sub

    Private Sub InicDataSet()
        dsPopRez = New DataSet()
        ' The table is created as "Dok" and renamed to ImeTabelaRez in PopolniProblemi; tblPop
        ' keeps pointing at it either way.
        tblPop = dsPopRez.Tables.Add("Dok")

        Dim dcKol As DataColumn
        dcKol = New DataColumn("Sifra_OE", GetType(String))
        tblPop.Columns.Add(dcKol)
        dcKol = New DataColumn("Broj_Lista", GetType(String))
        tblPop.Columns.Add(dcKol)
        dcKol = New DataColumn("Status", GetType(String))
        tblPop.Columns.Add(dcKol)
        dcKol = New DataColumn("Opis", GetType(String))
        tblPop.Columns.Add(dcKol)
    End Sub

    Public Structure PLista
        Dim Sifra_Oe As String
        Dim Broj_Lista As String
        Dim Prenesen As String
    End Structure

    Public Structure Popisi
        Dim Sifra_OE As String
        Dim Datum As Date
        Dim PopisID As Integer
    End Structure

    ''' <summary>
    ''' Clears the status, compacts the local database through UnvCE.KompaktBaza and shows its
    ''' message text on failure. A False result makes cmdPocni close the form.
    ''' </summary>
    Private Function BrisiDokLok() As Boolean
        Dim s As String

        txtStatus.Text = ""
        Me.PorStatus("Pocnuvam so kompaktiranje", False)
        txtStatus.Text = ""

        If Not UnvCE.KompaktBaza(True, s) Then
            Me.PorStatus("Greska pri kompakt", False)

            MsgBox(s)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Enter or F23 on a grid row shows that row's full Opis text, which the narrow column may cut
    ''' off.
    ''' </summary>
    Private Sub bGridPrik_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles bGridPrik.KeyUp
        If (e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.F23) Then
            If bGridPrik.CurrentRowIndex < 0 Then
                Return
            End If

            Dim bGreska As String
            Dim NovRed As DataRow
            ' The cast assumes the grid is bound to a DataView, as set by PopolniProblemi.
            NovRed = CType(bGridPrik.DataSource, DataView)(bGridPrik.CurrentRowIndex).Row

            bGreska = Konv.ObjVoStr(NovRed("Opis"))
            MessageBox.Show(bGreska)
        End If
    End Sub

    Private Sub bGridPrik_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles bGridPrik.KeyPress
        If Kopce.EnterEKakoCharUslovno(e.KeyChar) Then
            If bGridPrik.CurrentRowIndex < 0 Then
                Return
            End If


            ' Marks the key as handled so the grid does not also process the Enter character.
            e.Handled = True

            Dim bGreska As String
            Dim NovRed As DataRow
            NovRed = CType(bGridPrik.DataSource, DataView)(bGridPrik.CurrentRowIndex).Row

            bGreska = Konv.ObjVoStr(NovRed("Opis"))
            MessageBox.Show(bGreska)

        End If
    End Sub

    ''' <summary>
    ''' Both connect paths need a user and password first; the checkbox picks the web service or the
    ''' direct SQL connection.
    ''' </summary>
    Private Sub cmdPovrziSe_Kliknat() Handles cmdPovrziSe.Kliknat
        If Not ProveriUserPass() Then
            Exit Sub
        End If

        If chkTipPrak.Checked Then
            Me.CistoPovrziSeWEB()
        Else
            Me.CistoPovrziSe()
        End If


    End Sub

    ''' <summary>
    ''' Connects directly to the central server and looks up the latest inventory for the current
    ''' org unit. On success it fills the org unit and date, stores the inventory id and swaps the
    ''' connect button for the send button. On failure it re-enables connect and returns focus to
    ''' the password.
    ''' </summary>
    Private Sub CistoPovrziSe()
        cmdPovrziSe.Enabled = False
        Dim ImeBaza As String = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("ImeBaza")
        Dim IPAdr As String = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("IPAdr")

        bPoslPwd = txtPwd.Text
        ' Reset first, so a failed connect leaves no inventory id and the direct send refuses to
        ' run.
        bIDPopis = 0

        If PovrziSeSrv(modPrv.cnSrv, IPAdr, ImeBaza, txtKorisnik.Text, txtPwd.Text) Then
            bPovrzan = True


            Dim PoslPopis As ZaglPopis

            PoslPopis = BazaPopis.NajdiPoslPopis(modPrv.cnSrv, modPrv.TekovnaOrgEd)

            txtOrgEd.Text = Convert.ToString(PoslPopis.Sifra_OE)
            txtDatum.Text = DatVre.IscistiOdVremeKakoString(PoslPopis.Datum)

            bIDPopis = PoslPopis.IdPopis

            txtOrgEd.Visible = True
            txtDatum.Visible = True
            cmdPovrziSe.Visible = False
            cmdPocni.Visible = True
            cmdPocni.Focus()
            Exit Sub
        End If

        cmdPovrziSe.Enabled = True
        txtPwd.Focus()
    End Sub


    ''' <summary>
    ''' Same connect step through the web service. The service receives a connection string built
    ''' from the stored server settings and typed credentials, and returns the latest inventory's
    ''' date, org unit and id for the current org unit. A False result shows the service's message
    ''' and leaves the user on the connect step. Exceptions hide the org unit and date and bring the
    ''' connect button back.
    ''' </summary>
    Private Sub CistoPovrziSeWEB()
        Dim Pogresil As Boolean = False
        Try
            cmdPovrziSe.Enabled = False
            Dim ImeBaza As String
            Dim IPAdr As String

            ImeBaza = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("ImeBaza")
            IPAdr = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("IPAdr")
            Dim ServStr As String = "server=" & IPAdr & ";database=" & ImeBaza & ";user ID=" & txtKorisnik.Text.Trim() & ";password=" & txtPwd.Text.Trim() & "; Connection Timeout=120"

            Dim bPo As Boolean
            Dim bIdPo As Integer
            Dim bOE As Integer
            Dim bDat As Date
            Dim bPorak As String = ""

            Me.PorStatus("Se povrz. preku WEB..")

            Dim WebServ As New wMobPopis.wMobTrans.wMobService()

            WebServ.Url = zemiUrl.GetWebServiceUrl

            Me.PorStatus("Se povrzuvam...")


            ' bDat, bOE, bIdPo and bPorak come back filled by the service; bPorak holds its error
            ' text.
            bPo = WebServ.NajdiPoslPopis(ServStr, modPrv.TekovnaOrgEd, bDat, bOE, bIdPo, bPorak)
            If Not bPo Then
                PorStatus("Ne se povrzav so WEB Servisot")
                MessageBox.Show("wMobTrans.wMobService" & vbNewLine & bPorak)
                cmdPovrziSe.Enabled = True
                txtPwd.Focus()
                Exit Sub
            End If

            bIDPopis = bIdPo

            txtOrgEd.Text = Konv.ObjVoStr(bOE)
            txtDatum.Text = DatVre.IscistiOdVremeKakoString(bDat)
            txtOrgEd.Visible = True
            txtDatum.Visible = True

            ' On this path the password is remembered only after the service call has succeeded.
            bPoslPwd = txtPwd.Text


            cmdPovrziSe.Visible = False
            cmdPocni.Visible = True
            cmdPocni.Focus()

            PorStatus("OK->Pritisni *PRATI*")
        Catch ex As SqlClient.SqlException
            MsgBox("BR: " & ex.Number & vbNewLine & "POR: " & ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "SQL Exception")
            Pogresil = True
        Catch Ex As Exception
            MsgBox("POR: " & Ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Exception")
            Pogresil = True
        End Try

        ' Restores the connect state only after an exception; the plain failure branch above has
        ' already handled its own return.
        If Pogresil Then
            cmdPovrziSe.Enabled = True
            txtOrgEd.Visible = False
            txtDatum.Visible = False
            cmdPovrziSe.Visible = True
        End If

    End Sub


    ''' <summary>
    ''' Fixed light colours built from three byte values, so the buttons look the same wherever they
    ''' are used.
    ''' </summary>
    Public Shared Function BojaPovrziSe() As System.Drawing.Color
        Return System.Drawing.Color.FromArgb(CType(204, System.Byte), CType(232, System.Byte), CType(214, System.Byte))
    End Function

    Public Shared Function BojaAzuriranje() As System.Drawing.Color
        Return System.Drawing.Color.FromArgb(CType(247, System.Byte), CType(214, System.Byte), CType(214, System.Byte))
    End Function

    ''' <summary>
    ''' GlavnaOpc True gives the highlight used after a successful send; False gives the normal exit
    ''' colour.
    ''' </summary>
    Public Shared Function BojaIzlez(ByVal GlavnaOpc As Boolean) As System.Drawing.Color
        If GlavnaOpc Then
            Return System.Drawing.Color.LightGreen
        Else
            Return System.Drawing.Color.GhostWhite
        End If
    End Function

    Public Shared Function BojaKompakt() As System.Drawing.Color
        Return System.Drawing.Color.Goldenrod
    End Function

    Private Sub txtPwd_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPwd.GotFocus
        Me.txtPwd.SelectAll()
    End Sub

    ''' <summary>
    ''' Replaces the status text without the trailing space that the two-argument overload adds.
    ''' </summary>
    Private Sub PorStatus(ByVal Poraka As String)
        txtStatus.Text = Poraka
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Blocks both connect and send when the user or password is blank, focusing the empty field.
    ''' It uses the resource text when there is one and a built-in message when the resource is
    ''' blank.
    ''' </summary>
    Private Function ProveriUserPass() As Boolean
        Dim Poraka As String

        If txtKorisnik.Text.Trim() = "" Then
            Poraka = ResNasi.Daj("vnuser")
            If Poraka.Trim = "" Then
                Poraka = "Vnesete korisnicko ime"
            End If
            MsgBox(Poraka, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Login")
            txtKorisnik.Focus()
            Return False
        End If
        If txtPwd.Text.Trim() = "" Then
            Poraka = ResNasi.Daj("vnpass")
            If Poraka.Trim = "" Then
                Poraka = "Vnesete lozinka"
            End If
            MsgBox(Poraka, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Login")
            txtPwd.Focus()
            Return False
        End If

        Return True
    End Function
End Class
