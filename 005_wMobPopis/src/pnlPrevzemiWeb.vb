' Downloads the article catalogue and barcodes from a central source into local storage, either
' through a web service or by calling stored procedures on a central SQL Server database directly.
' The Prevzemi button checks the credentials, then picks a path from chkTipPrevz. Checked uses the
' web service, which takes a connection string built from the form fields. Unchecked opens cnCen
' and runs ZemiArtikli, then ZemiABarKod. Both paths load articles before barcodes, because a
' barcode is stored only for an article code already in the local catalogue. The STOP button sets
' bStopKliknat, which every download loop checks; Application.DoEvents calls inside the loops let
' that click be handled while the UI thread is busy.
Option Strict On
Option Explicit On 

Imports wMobPrevzemiPodatoci.BazaKatartCE
Imports wMobPrevzemiPodatoci.BazaABarKodCE

Imports wMobPopis.modPrv

Imports System.Data.SqlClient
Imports wMobPrevzemiPodatoci.ClsKonekcija

Public Class pnlPrevzemiWeb
    Inherits OpstPanel

    ''' <summary>
    ''' Returned by the read-only IzlStatus property.
    ''' </summary>
    Private bIzlezenStatus As frmGlavna.IzlezniStatusi
    ''' <summary>
    ''' The owning form passed to the constructor.
    ''' </summary>
    Private bVoForma As OpstForm

    ''' <summary>
    ''' Raised with IzlezniStatusi.Kraj when the exit button is clicked; the host handles the actual
    ''' closing.
    ''' </summary>
    Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)
    Event DajGradRegion(ByVal Sifra_Grad As String, ByVal Sifra_Reg As String)

    ''' <summary>
    ''' Connection to the central database, used only by the direct SQL path. cmdPocni_Kliknat opens
    ''' it before CistoZemiArtikli and CistoZemiBar run their stored procedures, and closes it after
    ''' both finish.
    ''' </summary>
    Dim cnCen As New SqlConnection
    Private txtStatus As OpstParLblTxt

    Private WithEvents txtKorisnik As OpstParLblTxtOpis
    Private WithEvents txtPwd As OpstParLblTxtOpis
    Private txtBrDok As OpstParLblTxtOpis
    Private txtKolkuDena As OpstParLblTxt
    Private txtOrgEd As OpstParLblTxt
    Private chkTipPrevz As OpstCheckBox
    Private pBar As New ProgressBar
    Private WithEvents cmdPocni As OpstButtonLok
    Private WithEvents cmdIzlez As OpstButtonLok
    Private WithEvents cmdStop As OpstButton
    ''' <summary>
    ''' Cancellation flag set by STOP. Each run clears it at the start and again at the end, and
    ''' each download loop tests it at the top of every row.
    ''' </summary>
    Private bStopKliknat As Boolean = False '19.11.2007

    Private lblAkt As OpstLbl
    Private chAktiven As OpstCheckBox
    Private TekPrekuWeb As Integer = 0

    Public Sub New(ByVal VoForma As OpstForm)
        MyBase.New()

        InitializeComponent()
        bVoForma = VoForma

        DrugoInic()
    End Sub

    ''' <summary>
    ''' Builds the panel's controls in code. Y starts at 27 and grows by 22 per row, so the rows
    ''' fall at 27 (user), 49 (password), 71 (org unit), 93 (days), 115 (item counter) and 137 (the
    ''' two checkboxes).
    ''' </summary>
    Private Sub DrugoInic()
        Dim X As Integer = 66
        Dim Y As Integer = 27
        Dim TekstKor As String
        Dim TekstBaz As String
        Dim TekstPoint As String

        txtStatus = New OpstParLblTxt(Me, 54, 2, 190, "k-status")
        Me.txtStatus.Enabled = False

        ' These three configuration values prefill the login. The database name and the server
        ' address are kept in the PoleOpis descriptions of the user and password fields, and later
        ' become the database and server parts of the connection string.
        TekstKor = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("ImeKor")
        TekstBaz = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("ImeBaza")
        TekstPoint = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("IPAdr")

        Me.txtKorisnik = New OpstParLblTxtOpis(Me, X, Y, 90, "k-korisnik", 50, "")
        Me.txtKorisnik.Text = TekstKor
        Me.txtKorisnik.PoleOpis = TekstBaz
        Y += 22
        Me.txtPwd = New OpstParLblTxtOpis(Me, X, Y, 90, "k-lozinka", 100, "") 'NEMA PRIPREMA ZA POSLEDICITE....
        Me.txtPwd.PasswordChar = "*"c
        Me.txtPwd.PoleOpis = TekstPoint

        Y += 22 '3 nova TB
        Me.txtOrgEd = New OpstParLblTxt(Me, X + 50, Y, 35, "k-samoodorg")
        Me.txtOrgEd.Text = modPrv.TekovnaOrgEd
        Y += 22
        Me.txtKolkuDena = New OpstParLblTxt(Me, X + 50, Y, 35, "k-dena-promet")
        ' Zero days means no date filter, which gives a full download (see CistoZemiBar).
        Me.txtKolkuDena.Text = "0"
        Y += 22
        Me.txtBrDok = New OpstParLblTxtOpis(Me, X, Y, 55, "k-stavki", 85, "")
        ' Disabled because it works only as a display of the running row count (Text) and the
        ' current article code (PoleOpis).
        Me.txtBrDok.Enabled = False
        Y += 22
        Me.chAktiven = New OpstCheckBox(Me, 225, Y, "Àêòèâ.", 175, False)

        Me.chkTipPrevz = New OpstCheckBox(Me, 8, Y, "", 90, False)
        ' A configured "Kom" value above zero preselects the web service path.
        Dim ImaKom As Integer = Konv.ObjVoInt(BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("Kom"))
        With Me.chkTipPrevz
            .Width = Me.Width - 30
            .Text = ResNasi.Daj("tip-prevz")
            .Checked = ImaKom > 0
        End With

        With Me.chAktiven
            .Width = Me.Width - 100
            .Checked = False
        End With

        Me.cmdStop = New OpstButton
        Me.Controls.Add(Me.cmdStop)
        With Me.cmdStop
            .Width = 60
            .Height = 20
            .Text = "STOP"
            .Top = Me.chkTipPrevz.Bottom + 5
            ' Right-aligned to the primary screen's working area. With a width of 60 and a 5-pixel
            ' margin, Left is the screen width minus 65.
            .Left = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - Me.cmdStop.Width - 5
            .BackColor = Color.FromArgb(CType(255, Byte), CType(70, Byte), CType(70, Byte))
            .Enabled = False
        End With

        Me.Controls.Add(Me.pBar)
        With Me.pBar
            ' Fills the row to the left of STOP. It starts at 5 and is the screen width minus 75
            ' wide, so its right edge sits 5 pixels before the button.
            .Width = Screen.PrimaryScreen.WorkingArea.Width - Me.cmdStop.Width - 15
            .Left = 5
            .Top = Me.cmdStop.Top
            .Minimum = 0
            .Height = Me.cmdStop.Height
        End With

        Me.cmdPocni = New OpstButtonLok(Me, 10, 200, 90, 30, "k-prevzemi")
        Me.cmdIzlez = New OpstButtonLok(Me, 130, 200, 90, 30, "k-izlez")

    End Sub

    ''' <summary>
    ''' Only sets the flag and resets the buttons. The running loop sees the flag on its next row,
    ''' once a DoEvents call has let this click be processed.
    ''' </summary>
    Private Sub cmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStop.Click
        bStopKliknat = True
        OdPocetok()
    End Sub

    ''' <summary>
    ''' Returns the buttons to their idle state: Prevzemi is enabled and STOP is disabled.
    ''' </summary>
    Private Sub OdPocetok()
        Me.cmdStop.Enabled = False
        Me.cmdPocni.Enabled = True
    End Sub

    ' _______________ Public Funkcii __________________
    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            IzlStatus = bIzlezenStatus
        End Get
    End Property

    ' _______________ Event Procs _______________
    Private Sub pnlIzberiDok_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        ' Moves focus straight to the password, the one login field not prefilled from
        ' configuration.
        Me.txtPwd.Focus()
    End Sub

    ' _______________ Private Funkcii ___________________
    Private Sub PorStatus(ByVal Poraka As String)
        Me.txtStatus.Text = Poraka
        Application.DoEvents()
    End Sub

    Private Sub cmdIzlez_Kliknat() Handles cmdIzlez.Kliknat
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Kraj)
    End Sub


    ''' <summary>
    ''' Runs a full download. It validates the login, switches the buttons into running mode, takes
    ''' one of the two paths, and then resets the progress bar, the stop flag and the buttons.
    ''' </summary>
    Private Sub cmdPocni_Kliknat() Handles cmdPocni.Kliknat
        Dim sSifra As String

        If Not ProveriUserPass() Then Exit Sub
        Me.cmdPocni.Enabled = False '19.11.2007
        Me.cmdStop.Enabled = True '
        bStopKliknat = False

        ' Checked means the web service path. Unchecked means a direct connection to the central
        ' database.
        If Me.chkTipPrevz.CheckState = CheckState.Checked Then 'komercijanta
            Dim PrekTabSifri As Boolean
            Dim sCon As String
            Dim nBrArt As Integer, nBrArtMax As Integer
            Dim ArtInfo As BazaKatartCE.ArtPolinja, dsArtZapisi As DataSet
            Dim BrRedPrevz As Integer 'Broj na prevzemeni
            Dim KolkuDrg As Decimal, ISter As Boolean
            Dim KolDena As Integer
            Dim ws As wmobPopis.wMobTrans.wMobService
            Dim BarInfo As BazaABarKodCE.ABarPolinja
            Dim dsBarZapisi As DataSet
            Dim tBroj As String
            Dim sSifra2 As String
            Dim nBrBark As Integer, nBrBarkMax As Integer, ArtInfo2 As BazaKatartCE.ArtPolinja

            BrRedPrevz = 0
            PrekTabSifri = False 'Ne e izvrsen prekinot
            dsArtZapisi = New DataSet()
            KolDena = Konv.TxtVoInt(Me.txtKolkuDena.Text)
            KolkuDrg = 0D
            PorStatus("Se povrzuvam so WEB servisot")
            ws = New wmobPopis.wMobTrans.wMobService()
            ' The service URL comes from zemiUrl rather than from the proxy's default.
            ws.Url = zemiUrl.GetWebServiceUrl()
            ' If a service call returns False, sSifra is what gets shown in the error message box.
            sSifra = "Stara vrednost"
            ' Server comes from the password field's description (IPAdr) and database from the
            ' user field's description (ImeBaza). Each value is quoted by VrednostVoKonekcija, so
            ' a semicolon or equals sign inside the password cannot split the string.
            sCon = "server=" + VrednostVoKonekcija(txtPwd.PoleOpis) + ";database=" + VrednostVoKonekcija(txtKorisnik.PoleOpis) + ";user ID=" + VrednostVoKonekcija(Me.txtKorisnik.Text) + ";password=" + VrednostVoKonekcija(Me.txtPwd.Text)
            Try
                PorStatus("Zemam artikli...")
                ' The day count is sent as a string. A False return aborts the whole run before
                ' any barcodes are fetched.
                If Not ws.ZemiArtikliZaPopisNovo(sCon, Me.txtOrgEd.Text.Trim, Konv.ObjVoStr(KolDena), dsArtZapisi, sSifra, Me.chAktiven.Checked) Then
                    PorStatus("Ne se povrzav so WEB Servisot")
                    MessageBox.Show("wMobTrans.wMobService" + ControlChars.CrLf + sSifra)
                    OdPocetok()
                    Exit Sub
                End If
                'Ja zema Bazata od podatocnata struktura DataSet
                nBrArtMax = dsArtZapisi.Tables(0).Rows.Count
                pBar.Maximum = nBrArtMax
                PorStatus("Vkupno artikli " + CType(nBrArtMax, String))
                Try
                    With dsArtZapisi.Tables(0)
                        ' A stop leaves the Sub at once. The buttons were already reset by
                        ' cmdStop_Click.
                        For nBrArt = 0 To nBrArtMax - 1
                            If Me.bStopKliknat Then Exit Sub
                            ' nBrBark counts articles here. The counter, progress bar and DoEvents
                            ' are refreshed every 16th row, so 1000 rows give 62 refreshes; the
                            ' final refresh after the loop then shows 1000.
                            nBrBark += 1
                            sSifra2 = .Rows(nBrArt).Item("Sifra_Art").ToString() 'Javite site field-ovi
                            If nBrBark Mod 16 = 0 Then
                                Me.txtBrDok.Text = nBrBark.ToString()
                                Me.txtBrDok.PoleOpis = sSifra2
                                pBar.Value = nBrBark
                                Application.DoEvents()
                            End If
                            ' ZemiStr reports whether the code already exists locally and loads
                            ' ArtInfo. The fields below are then overwritten from the row, and
                            ' ISter chooses between insert (ZacuvajKatart) and update
                            ' (IzmeniKatart).
                            ISter = BazaKatartCE.ZemiStr(sSifra2, ArtInfo)
                            ArtInfo.Sifra_Art = sSifra2
                            ArtInfo.ImeArt = Konv.ObjVoStr(.Rows(nBrArt).Item("ImeArt"))
                            ArtInfo.EdMera = Konv.ObjVoStr(.Rows(nBrArt).Item("EdMera"))
                            ArtInfo.Nom = Konv.ObjVoStr(.Rows(nBrArt).Item("Nom"))
                            ArtInfo.Cena = Konv.ObjVoDec(.Rows(nBrArt).Item("DogCena"))
                            ArtInfo.MalCena = Konv.ObjVoDec(.Rows(nBrArt).Item("MalCena"))
                            ArtInfo.GotCena = Konv.ObjVoDec(.Rows(nBrArt).Item("GotCena"))
                            ' KolkuDrg stays 0 throughout, so every field the service does not
                            ' supply is reset to zero or an empty string.
                            ArtInfo.ProcOsn = KolkuDrg
                            ArtInfo.Sostojba = KolkuDrg
                            ArtInfo.SodrziEd = Konv.ObjVoDec(.Rows(nBrArt).Item("SodrziEd").ToString())
                            ArtInfo.ImaKomerc = Konv.ObjVoInt(.Rows(nBrArt).Item("ImaKomerc").ToString())
                            ArtInfo.Tezina = CType(KolkuDrg, Single)
                            ArtInfo.ProcAlk = KolkuDrg
                            ArtInfo.Sifra_Amb = ""
                            ArtInfo.KolkuDrg = KolkuDrg
                            ArtInfo.Rabat_Dali = ""
                            ArtInfo.Reden_Broj = CType(KolkuDrg, Integer)
                            ArtInfo.Sifra_Podelba = ""
                            If Not ISter Then 'Nema takva sifra
                                ' On a failed save, the shared connection cn is closed and
                                ' reopened through PovrziSeCE(False), and the save is tried once
                                ' more. A second failure is reported for that article only, and
                                ' the loop goes on.
                                If Not BazaKatartCE.ZacuvajKatart(ArtInfo) Then
                                    cn.Close()
                                    PovrziSeCE(False)
                                    If Not BazaKatartCE.ZacuvajKatart(ArtInfo) Then 'klucno an.sifra
                                        MessageBox.Show("Ne e vnesen artikal " + sSifra2)
                                    End If
                                End If
                            Else
                                If Not BazaKatartCE.IzmeniKatart(ArtInfo) Then 'klucno an.sifra
                                    cn.Close()
                                    PovrziSeCE(False)
                                    If Not BazaKatartCE.IzmeniKatart(ArtInfo) Then 'klucno an.sifra
                                        MessageBox.Show("Ne e vnesen artikal " + sSifra2)
                                    End If
                                End If
                            End If
                        Next
                    End With
                    Me.txtBrDok.Text = nBrBark.ToString()
                    Me.txtBrDok.PoleOpis = sSifra2
                    pBar.Value = nBrBark
                    Application.DoEvents()

                    Try
                        ' Releases the row data. Any error here is ignored, because the articles
                        ' are already stored.
                        dsArtZapisi.Clear()
                        dsArtZapisi = Nothing
                    Catch ex As Exception

                    End Try

                    PrekTabSifri = True
                Catch exTab As Exception
                    PrekTabSifri = False
                    MessageBox.Show(exTab.Message)
                End Try


            Catch exWeb As Exception
                MessageBox.Show("cmdPocni_Kliknat()->ws.ZemiArtikliZaPopis(...)" + ControlChars.CrLf + exWeb.Message)
            End Try

            ' Reached after the article phase unless that phase exited on a False service return
            ' or on a stop.
            Try
                dsBarZapisi = New DataSet()
                pBar.Value = 0
                PorStatus("Zemam BAR KODOVI...")
                ' Uses the same connection string, org unit, day count and active flag as the
                ' article call.
                If Not ws.ZemiABarkodZaPopisNovo(sCon, Me.txtOrgEd.Text.Trim, Konv.ObjVoStr(KolDena), dsBarZapisi, sSifra, Me.chAktiven.Checked) Then
                    PorStatus("Ne se povrzav so WEB Servisot")
                    MessageBox.Show("wMobTrans.wMobService" + ControlChars.CrLf + sSifra)
                    OdPocetok()
                    Exit Sub
                End If
                'Ja zema Bazata od podatocnata struktura DataSet
                nBrBarkMax = dsBarZapisi.Tables(0).Rows.Count
                pBar.Maximum = nBrBarkMax
                PorStatus("Vkupno BAR kodovi " + CType(nBrBarkMax, String))
                ' The roles of the two counters swap here: nBrBark is the loop index and nBrArt
                ' counts processed barcodes.
                nBrArt = 0
                With dsBarZapisi.Tables(0)
                    For nBrBark = 0 To nBrBarkMax - 1
                        If Me.bStopKliknat Then Exit Sub
                        nBrArt += 1
                        If nBrArt Mod 26 = 0 Then
                            Me.txtBrDok.Text = nBrArt.ToString()
                        End If
                        sSifra = .Rows(nBrBark).Item("Sifra_Art").ToString().Trim 'Javite site field-ovi
                        ' Barcodes whose article code is not in the local catalogue are skipped,
                        ' which is why articles are downloaded first.
                        ISter = BazaKatartCE.ZemiStr(sSifra, ArtInfo2)

                        If ISter Then 'Samo vo slucaj deka ja ima ovaa sifra vo katalogot
                            tBroj = .Rows(nBrBark).Item("Nom").ToString().Trim
                            If nBrArt Mod 26 = 0 Then
                                Me.txtBrDok.PoleOpis = sSifra + "/" + tBroj
                            End If
                            BarInfo.Sifra_Art = sSifra
                            BarInfo.Nom = tBroj

                            ' On failure, cn is closed and disposed, then reconnected through
                            ' PovrziSeCE(True) before one retry.
                            If Not BazaABarKodCE.ZacuvajABarKod(BarInfo) Then 'klucno funkcija
                                cn.Close()
                                cn.Dispose()
                                PovrziSeCE(True)
                                If Not BazaABarKodCE.ZacuvajABarKod(BarInfo) Then 'klucno funkcija 
                                    Application.DoEvents()
                                    MessageBox.Show("Ne e vnesen barkod za art. " + sSifra)
                                    Application.DoEvents()
                                End If
                            End If
                        End If

                        ' The progress bar moves every 12th barcode and the counter text every
                        ' 26th. DoEvents runs on every row, so STOP is noticed on the next row.
                        If nBrArt Mod 12 = 0 Then
                            pBar.Value = nBrArt
                        End If
                        Application.DoEvents()
                    Next
                End With

                Try
                    dsBarZapisi.Clear()
                    dsBarZapisi = Nothing
                Catch ex As Exception

                End Try

                PrekTabSifri = True
            Catch exTab As Exception
                PrekTabSifri = False
                MessageBox.Show("cmdPocni_Kliknat()->ws.ZemiABarkodZaPopis(...)" + ControlChars.CrLf + exTab.Message)
            End Try
            
            PorStatus("Gotovo")
        Else 'od "administracija"

            ' Direct path: the same credential fields are used to open cnCen.
            PorStatus("Se povrzuvam so centrala")
            Try
                ' Same field mapping and quoting as the web service connection string.
                cnCen.ConnectionString = "server=" + VrednostVoKonekcija(txtPwd.PoleOpis) + ";database=" + VrednostVoKonekcija(txtKorisnik.PoleOpis) + ";user ID=" + VrednostVoKonekcija(txtKorisnik.Text) + ";password=" + VrednostVoKonekcija(txtPwd.Text)
                cnCen.Open()
            Catch ex As Exception
                ' If the connection fails, the run ends here, with Prevzemi re-enabled and focus
                ' back on the password.
                MessageBox.Show(ex.Message + " " + ControlChars.CrLf + "Ne se povrza so centralna baza")
                Me.cmdPocni.Enabled = True
                Me.txtPwd.Focus()
                Exit Sub
            End Try

            ' The order matters, because CistoZemiBar keeps only barcodes whose article already
            ' exists locally. The Boolean results are used only for the status messages set inside
            ' the functions.
            ZemiArtikli()
            ZemiABarKod()

            Try
                ' Errors on close are ignored so that the run can still finish and reset.
                cnCen.Close()
            Catch ex As Exception
            End Try

            PorStatus("Gotovo")
        End If

        pBar.Value = 0
        bStopKliknat = False
        OdPocetok()
    End Sub

    ''' <summary>
    ''' Wraps CistoZemiArtikli with status messages. If a stop is already pending, it returns the
    ''' default False without touching the status.
    ''' </summary>
    Private Function ZemiArtikli() As Boolean

        If bStopKliknat Then Exit Function
        PorStatus("Zemam artikli")
        If CistoZemiArtikli() Then
            PorStatus("PREVZEMENI SE artiklite")
            ZemiArtikli = True
        Else
            PorStatus("NE SE PREVZEMENI artiklite")
            ZemiArtikli = False
        End If

    End Function

    ''' <summary>
    ''' Runs sp_PrevzemiArtikli on the open cnCen and stores each returned row as a local article.
    ''' It returns True only if the whole table was processed without an exception.
    ''' </summary>
    Private Function CistoZemiArtikli() As Boolean
        Dim brZapis As Integer, brZapMax As Integer
        Dim ArtInfo As BazaKatartCE.ArtPolinja, dsZapisi As DataSet
        Dim BrRedPrevz As Integer 'Broj na prevzemeni
        Dim PrekuTab As Boolean, ISter As Boolean, sSifra As String
        Dim KolkuDrg As Decimal
        Dim KolDena As Integer
        Dim nBrSlog As Integer

        BrRedPrevz = 0
        PrekuTab = False

        dsZapisi = New DataSet
        KolDena = Konv.TxtVoInt(Me.txtKolkuDena.Text)
        KolkuDrg = 0D


        Dim da As SqlDataAdapter
        Dim cm As SqlCommand

        Try
            da = New SqlDataAdapter
            cm = New SqlCommand
            With cm
                .Connection = cnCen
                .CommandType = CommandType.StoredProcedure
                .CommandText = "sp_PrevzemiArtikli"
                .Parameters.Clear()
                ' The org unit is always sent. The date and active filters are added only when
                ' they apply.
                .Parameters.Add(New SqlParameter("@Sifra_Oe", Me.txtOrgEd.Text))
                If KolDena > 0 Then
                    ' Example: with 7 days, @Datum_Dok is today minus 7 days, converted through
                    ' Konv.VoSqlDat. Zero or a negative count leaves the parameter out.
                    .Parameters.Add(New SqlParameter("@Datum_Dok", Konv.VoSqlDat(Today.AddDays(KolDena * -1))))
                End If
                If Me.chAktiven.Checked Then
                    ' "D" is sent only when the active checkbox is ticked. Otherwise the procedure
                    ' gets no @Aktiven at all.
                    .Parameters.Add(New SqlParameter("@Aktiven", "D"))
                End If
            End With
            da.SelectCommand = cm
            da.Fill(dsZapisi)
        Catch exx As Exception
            MessageBox.Show(exx.Message)
            ' A failed procedure call returns False before any local change is made.
            Return False
        End Try


        nBrSlog = dsZapisi.Tables.Count
        ' Only the first result table is read.
        brZapMax = dsZapisi.Tables(0).Rows.Count
        PorStatus("Vkupno artikli " + CType(brZapMax, String))
        Try
            With dsZapisi.Tables(0)
                pBar.Maximum = brZapMax
                For brZapis = 0 To brZapMax - 1
                    ' A stop returns the default False, so ZemiArtikli shows the not-downloaded
                    ' status and ZemiABarKod then exits on the same flag.
                    If bStopKliknat Then Exit Function
                    BrRedPrevz += 1
                    sSifra = .Rows(brZapis).Item("Sifra_Art").ToString() 'Javite site field-ovi
                    ' The counter text updates every 56th row. Progress and DoEvents run every
                    ' 12th row, so a STOP click is processed at most about 12 rows later.
                    If BrRedPrevz Mod 56 = 0 Then
                        Me.txtBrDok.Text = BrRedPrevz.ToString()
                        Me.txtBrDok.PoleOpis = sSifra
                    End If
                    ' Same insert-or-update choice as the web path. ZemiStr decides whether
                    ' ZacuvajKatart or IzmeniKatart is used.
                    ISter = BazaKatartCE.ZemiStr(sSifra, ArtInfo)
                    ArtInfo.Sifra_Art = sSifra
                    ArtInfo.ImeArt = Konv.ObjVoStr(.Rows(brZapis).Item("ImeArt"))
                    ArtInfo.EdMera = Konv.ObjVoStr(.Rows(brZapis).Item("EdMera"))
                    ArtInfo.Nom = Konv.ObjVoStr(.Rows(brZapis).Item("Nom"))
                    ArtInfo.Cena = Konv.ObjVoDec(.Rows(brZapis).Item("DogCena"))
                    ArtInfo.MalCena = Konv.ObjVoDec(.Rows(brZapis).Item("MalCena"))
                    ArtInfo.GotCena = Konv.ObjVoDec(.Rows(brZapis).Item("GotCena"))
                    ArtInfo.ProcOsn = KolkuDrg
                    ArtInfo.Sostojba = KolkuDrg
                    ArtInfo.SodrziEd = Konv.ObjVoDec(.Rows(brZapis).Item("SodrziEd").ToString())
                    ArtInfo.ImaKomerc = Konv.ObjVoInt(.Rows(brZapis).Item("ImaKomerc").ToString())
                    ArtInfo.Tezina = CType(KolkuDrg, Single)
                    ArtInfo.ProcAlk = KolkuDrg
                    ArtInfo.Sifra_Amb = ""
                    ArtInfo.KolkuDrg = KolkuDrg
                    ArtInfo.Rabat_Dali = ""
                    ArtInfo.Reden_Broj = CType(KolkuDrg, Integer)
                    ArtInfo.Sifra_Podelba = ""
                    If Not ISter Then 'Nema takva sifra
                        ' One reconnect through PovrziSeCE(False) and a single retry. A second
                        ' failure shows a message and moves on to the next row.
                        If Not BazaKatartCE.ZacuvajKatart(ArtInfo) Then
                            cn.Close()
                            PovrziSeCE(False)
                            If Not BazaKatartCE.ZacuvajKatart(ArtInfo) Then 'klucno an.sifra
                                MessageBox.Show("Ne e vnesen artikal " + sSifra)
                            End If
                        End If
                    Else
                        If Not BazaKatartCE.IzmeniKatart(ArtInfo) Then 'klucno an.sifra
                            cn.Close()
                            PovrziSeCE(False)
                            If Not BazaKatartCE.IzmeniKatart(ArtInfo) Then 'klucno an.sifra
                                MessageBox.Show("Ne e vnesen artikal " + sSifra)
                            End If
                        End If
                    End If
                    If BrRedPrevz Mod 12 = 0 Then
                        pBar.Value = BrRedPrevz
                        Application.DoEvents()
                    End If
                Next
            End With
            ' A final refresh, because the periodic updates skip the last rows when the count is
            ' not a multiple of 12 or 56.
            Me.txtBrDok.Text = BrRedPrevz.ToString()
            Me.txtBrDok.PoleOpis = sSifra
            pBar.Value = BrRedPrevz
            Application.DoEvents()
            PrekuTab = True
        Catch exTab As Exception
            PrekuTab = False
            MsgBox(exTab.Message)
        End Try

        ' True only if the loop completed. An exception inside it yields False after showing the
        ' message.
        CistoZemiArtikli = PrekuTab

    End Function

    ''' <summary>
    ''' Status wrapper around CistoZemiBar, mirroring ZemiArtikli.
    ''' </summary>
    Private Function ZemiABarKod() As Boolean
        'Ovdje se zema bar kodot
        If bStopKliknat Then Exit Function
        PorStatus("Zemam BAR KODOVI")
        If CistoZemiBar() Then
            PorStatus("PREVZEMENI SE BAR KODOVI")
            ZemiABarKod = True
        Else
            PorStatus("NE SE PREVZEMENI BAR KODOVI")
            ZemiABarKod = False
        End If

    End Function

    ''' <summary>
    ''' Runs sp_PrevzemiBarKod on cnCen with the same filters as the article procedure. It stores
    ''' each barcode whose article code exists locally and returns True when the table was fully
    ''' processed.
    ''' </summary>
    Private Function CistoZemiBar() As Boolean
        Dim brZapis As Integer, brZapMax As Integer
        Dim BarInf As BazaABarKodCE.ABarPolinja, dsZapisi As DataSet
        Dim ArtInfo As BazaKatartCE.ArtPolinja, ISter As Boolean
        Dim PrekuTab As Boolean, KolDena As Integer
        Dim BrPrevzeto As Integer, sSifra As String, tBroj As String
        BrPrevzeto = 0
        dsZapisi = New DataSet
        KolDena = Konv.TxtVoInt(Me.txtKolkuDena.Text)
        pBar.Value = 0

        Dim da As SqlDataAdapter
        Dim cm As SqlCommand
        Try
            da = New SqlDataAdapter
            cm = New SqlCommand
            With cm
                .Connection = cnCen
                .CommandType = CommandType.StoredProcedure
                .CommandText = "sp_PrevzemiBarKod"
                .Parameters.Clear()
                .Parameters.Add(New SqlParameter("@Sifra_Oe", Me.txtOrgEd.Text))
                If KolDena > 0 Then
                    ' Same day filter as the article procedure: it is sent only when the day count
                    ' is above zero.
                    .Parameters.Add(New SqlParameter("@Datum_Dok", Konv.VoSqlDat(Today.AddDays(KolDena * -1))))
                End If
                If Me.chAktiven.Checked Then
                    .Parameters.Add(New SqlParameter("@Aktiven", "D"))
                End If
            End With
            da.SelectCommand = cm
            da.Fill(dsZapisi)
        Catch exx As Exception
            MessageBox.Show(exx.Message)
            Return False
        End Try

        ' With 0 days this is a full download. All local barcodes are deleted once the new
        ' set has been fetched, so barcodes missing from the new set do not remain. With a day
        ' filter the existing rows are kept and only the returned ones are saved.
        If KolDena = 0 Then BazaABarKodCE.BrisiSiteZapisi()

        brZapMax = dsZapisi.Tables(0).Rows.Count
        PorStatus("Vkupno BAR KODOVI " + CType(brZapMax, String))


        Try
            With dsZapisi.Tables(0)
                pBar.Maximum = brZapMax
                For brZapis = 0 To brZapMax - 1
                    ' A stop returns False. After a full download, the local barcode table then
                    ' holds only the rows saved before the stop.
                    If bStopKliknat Then Exit Function
                    BrPrevzeto = BrPrevzeto + 1
                    If BrPrevzeto Mod 26 = 0 Then
                        Me.txtBrDok.Text = BrPrevzeto.ToString()
                    End If
                    ' The code is trimmed before the catalogue lookup, so trailing spaces from the
                    ' server do not cause a miss.
                    sSifra = .Rows(brZapis).Item("Sifra_Art").ToString().Trim 'Javite site field-ovi

                    ISter = BazaKatartCE.ZemiStr(sSifra, ArtInfo)

                    ' Rows for codes that are not in the local catalogue are counted but not
                    ' stored.
                    If ISter Then 'Samo vo slucaj deka ja ima ovaa sifra vo katalogot
                        tBroj = .Rows(brZapis).Item("Nom").ToString().Trim
                        If BrPrevzeto Mod 26 = 0 Then
                            Me.txtBrDok.PoleOpis = sSifra + "/" + tBroj
                        End If
                        BarInf.Sifra_Art = sSifra
                        BarInf.Nom = tBroj

                        ' On failure, cn is closed, disposed and reopened through
                        ' PovrziSeCE(True), followed by one retry. A second failure is reported
                        ' for that code only.
                        If Not BazaABarKodCE.ZacuvajABarKod(BarInf) Then 'klucno funkcija
                            cn.Close()
                            cn.Dispose()
                            PovrziSeCE(True)
                            If Not BazaABarKodCE.ZacuvajABarKod(BarInf) Then 'klucno funkcija 
                                Application.DoEvents()
                                MessageBox.Show("Ne e vnesen barkod za art. " + sSifra)
                                Application.DoEvents()
                            End If
                        End If
                    End If

                    ' The progress bar moves every 12th row and the counter every 26th. DoEvents
                    ' runs on every row to keep STOP responsive.
                    If BrPrevzeto Mod 12 = 0 Then
                        pBar.Value = BrPrevzeto
                    End If
                    Application.DoEvents()
                Next
            End With
            PrekuTab = True
        Catch exTab As Exception
            PrekuTab = False
            MsgBox(exTab.Message)
        End Try


        ' False when the fetch failed or the loop threw. Rows saved before an exception remain
        ' stored.
        CistoZemiBar = PrekuTab

    End Function

    ''' <summary>
    ''' Forward field navigation: user, then password, then org unit, then days. The target gets
    ''' focus and is returned; any other control, including the days field, returns Nothing.
    ''' </summary>
    Public Overrides Function SlednaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim KontrSl As System.Windows.Forms.Control = Nothing

        If Kontrola Is Me.txtKorisnik Then
            KontrSl = Me.txtPwd
        ElseIf Kontrola Is Me.txtPwd Then
            KontrSl = Me.txtOrgEd
        ElseIf Kontrola Is Me.txtOrgEd Then
            KontrSl = Me.txtKolkuDena
        Else
            Return Nothing
        End If

        If KontrSl IsNot Nothing Then KontrSl.Focus()
        Return KontrSl

    End Function

    ''' <summary>
    ''' Reverse of SlednaKontrola: days, then org unit, then password, then user. Nothing is
    ''' returned for the user field and for any control outside the chain.
    ''' </summary>
    Public Overrides Function PrethodnaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim KontrPret As System.Windows.Forms.Control = Nothing

        If Kontrola Is Me.txtOrgEd Then
            KontrPret = Me.txtPwd
        ElseIf Kontrola Is Me.txtPwd Then
            KontrPret = Me.txtKorisnik
        ElseIf Kontrola Is Me.txtKolkuDena Then
            KontrPret = Me.txtOrgEd
        Else
            Return Nothing
        End If
        If KontrPret IsNot Nothing Then KontrPret.Focus()
        Return KontrPret

    End Function

    ''' <summary>
    ''' Wraps a value in double quotes and doubles any embedded quote, so it can sit inside a
    ''' connection string. For example, ab"c becomes "ab""c", and Nothing becomes "".
    ''' </summary>
    Private Shared Function VrednostVoKonekcija(ByVal Vrednost As String) As String
        If Vrednost Is Nothing Then Vrednost = ""
        Return """" + Vrednost.Replace("""", """""") + """"
    End Function

    ''' <summary>
    ''' Requires a non-blank user name and password. On failure it shows a localized message,
    ''' falling back to fixed text when the resource is empty, and focuses the missing field.
    ''' </summary>
    Private Function ProveriUserPass() As Boolean
        Dim Tekst As String = ""
        If Me.txtKorisnik.Text.Trim = "" Then
            Tekst = ResNasi.Daj("vnuser")
            If Tekst.Trim = "" Then Tekst = "Vnesete korisnicko ime"
            MsgBox(Tekst, MsgBoxStyle.Exclamation, "Login")
            Me.txtKorisnik.Focus()
            ProveriUserPass = False
        ElseIf Me.txtPwd.Text.Trim = "" Then
            Tekst = ResNasi.Daj("vnpass")
            If Tekst.Trim = "" Then Tekst = "Vnesete lozinka"
            MsgBox(Tekst, MsgBoxStyle.Exclamation, "Login")
            Me.txtPwd.Focus()
            ProveriUserPass = False
        Else
            ProveriUserPass = True
        End If
    End Function

End Class
