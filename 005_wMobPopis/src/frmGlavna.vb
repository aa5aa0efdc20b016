' Main form of the handheld app. It builds four tab pages (header, items, menu, reports), connects
' the barcode reader and, on one device model, the hardware keypad, and moves the user between
' tabs when a panel raises BaraIzlez. The header panel holds the document fields and
' pnlGlava.SostMask, which every save and edit path reads to tell a new document from one loaded
' from the database. On save, NapolniDokrSite copies the header into a BazaPopisCE record.
' PotvrdiDok then writes that record and one row per item from pnlStavki.TabStavki inside a SQL CE
' transaction, and a fresh empty document follows.
Imports Symbol

Public Class frmGlavna
    Inherits OpstForm

    ''' <summary>
    ''' DrugoInic must run after InitializeComponent, because it adds panels, selects tabs and
    ''' rescales controls the designer created.
    ''' </summary>
    Public Sub New(ByVal Naslov As String)

        MyBase.New(Naslov)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        DrugoInic()

    End Sub

#Region " Po sluzbena        "
    ''' <summary>
    ''' Exit codes that panels pass through BaraIzlez. The handlers in this form act on Napred,
    ''' Nazad, Kraj and NovaLista, and send any other value to a default branch.
    ''' </summary>
    Public Enum IzlezniStatusi
        Napred = 0
        Nazad = 1
        Potvrda = 2
        PotvrdaPecati = 3
        PotvrdaPecatiRazdr = 4
        Ponisti = 5
        Brisi = 6
        Kraj = 7
        Izmeni = 8
        OdiNaAmbal = 9
        Nisto = 10
        PotvrdaINeg = 11
        PotvrdaFiskalen = 12
        PotvrdaPecSamoUpl = 13
        NovaLista = 14
    End Enum

    ''' <summary>
    ''' These are Shared so other code can read them without a form reference. Of these flags, only
    ''' PrebarSirokArt and LevoDesnoIncr are set in this form, from configuration in DrugoInic.
    ''' </summary>
    Public Shared SkrijMinimize As Boolean = False
    Public Shared PrebarSirokArt As Boolean = False
    Public Shared SostVoPak As Boolean = False
    Public Shared IzmenaIspecatenMoze As Boolean = False
    Public Shared LevoDesnoIncr As Boolean = False

    ''' <summary>
    ''' Reads configuration, creates the barcode reader, panels and message objects, and hooks the
    ''' keypad on the MC70. It then starts an empty document and rescales the form last, so the
    ''' added panels are rescaled too.
    ''' </summary>
    Private Sub DrugoInic()

        ' A missing org unit only warns. Initialisation continues, and TekovnaOrgEd is later
        ' converted for Sifra_Oe as it is.
        If TekovnaOrgEd = "" Then
            MsgBox("Nema tekovna org.edinica")
        End If

        ' Only the trimmed value "D" turns a flag on. Any other value leaves its default False.
        If BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("Prebar_Sirok_Art").Trim = "D" Then
            PrebarSirokArt = True
        End If
        ' When resizing is on, the label multiplier is doubled to match the factor of 2 that
        ' ResizeControls applies to every control.
        If modPrv.DaliResize = "D" Then
            wMobPopis.TekProm.LabelaMnozitel = 2
        End If

        If BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("Levo_Desno_Incr").Trim = "D" Then
            LevoDesnoIncr = True
        End If

        ' MojBarKodLok is the WithEvents field. Assigning the reader to it connects
        ' ProcitanKodArtikl, and clearing it first drops any handler attached to a previous
        ' reader.
        MojBarKodLok = Nothing
        MojBarKod = New IfcBarKodUnv(Me)
        MojBarKodLok = MojBarKod

        pnlGlava = New pnlGlavaDok(Me)
        ' Panels are added in this order, which gives the tab indices used throughout: 0 header, 1
        ' items, 2 menu, 3 reports.
        DodajPanel(pnlGlava, "k-krt-pop")

        pnlStavki = New pnlPopStav(Me)
        DodajPanel(pnlStavki, "k-krt-art")

        pnlMeni = New pnlGlavnoMeni(Me)
        DodajPanel(pnlMeni, "File")

        pnlIzv = New pnlIzvestai(Me)
        DodajPanel(pnlIzv, ResNasi.Daj("i-izvestai"))

        ' PorakaAzur is shown around the database write in PotvrdiMatDok. Each object is tied to
        ' this form with its own level.
        PorakaAzur = New JaviPor(JaviPor.OpasNivo.Azuriranje, Me, JaviPor.JaviDodOpc.Nisto)
        PorakaPec = New JaviPor(JaviPor.OpasNivo.Pecatenje, Me, JaviPor.JaviDodOpc.Nisto)
        PorakaPrenos = New JaviPor(JaviPor.OpasNivo.Prevz, Me, JaviPor.JaviDodOpc.Nisto)
        PorakaObrab = New JaviPor(JaviPor.OpasNivo.Opasno, Me, JaviPor.JaviDodOpc.Nisto)


        ' If creating the keypad throws, a message is shown and SymbKeyPad stays Nothing. The
        ' handler is then never attached, and the form works without key notifications.
        If KojUred = KoiUredi.SymbolMC70 Then
            Try
                SymbKeyPad = New Symbol.Keyboard.KeyPad
            Catch ee As Exception
                MessageBox.Show("Keyboard support not available")
            End Try
            If Not (SymbKeyPad Is Nothing) Then
                Try
                    AddHandler SymbKeyPad.KeyStateNotify, AddressOf SymbKeyPad_KeyStateNotify
                Catch ee As Exception
                    MessageBox.Show("Keyboard events not available")
                End Try
            End If
        End If

        ' Starts with a reset header tab before focusing it, so the first screen is always a new
        ' document.
        PocniNovDok()

        pnlGlava.Focus()

        ResizeControls(Me)
    End Sub
    ''' <summary>
    ''' Recursively doubles the geometry of every child control when DaliResize is "D", and does
    ''' nothing otherwise. Children are scaled after their parent, and their Left and Top are
    ''' relative to it, so the layout keeps its proportions: a child at Left 5, Width 40 ends at
    ''' Left 10, Width 80. Calling this twice on the same tree would quadruple sizes, so it runs
    ''' once, at the end of DrugoInic.
    ''' </summary>
    Public Shared Sub ResizeControls(ByVal Ctrl As Control)
        Dim ctrl1 As Control
        If modPrv.DaliResize = "D" Then
            For Each ctrl1 In Ctrl.Controls
                ' Labels keep their height. Their width and position are still doubled below.
                If TypeOf ctrl1 Is Label Then
                Else
                    ctrl1.Height = (ctrl1.Height * 2)
                End If
                ' All three grid types are cast to DataGrid, so DataGridTenok and NasDataGrid must
                ' derive from it for the cast to succeed.
                If TypeOf ctrl1 Is DataGridTenok Or TypeOf ctrl1 Is NasDataGrid Or TypeOf ctrl1 Is DataGrid Then
                    Dim dg As DataGrid = CType(ctrl1, DataGrid)
                    If Not (dg Is Nothing) Then
                        Dim i, j As Integer
                        For i = 0 To dg.TableStyles.Count - 1
                            Dim grTableStyle As DataGridTableStyle = dg.TableStyles(i)
                            For j = 0 To grTableStyle.GridColumnStyles.Count - 1
                                ' Column widths are doubled too, because a column style's width
                                ' does not follow the grid control's own width. For example, 35
                                ' becomes 70.
                                grTableStyle.GridColumnStyles(j).Width = Convert.ToInt32(grTableStyle.GridColumnStyles(j).Width * 2)
                            Next
                            grTableStyle = Nothing
                        Next
                        Dim vS As VScrollBar
                        ' The grid's scroll bars are not exposed publicly, so they are read
                        ' through reflection from the private fields m_sbVert and m_sbHorz.
                        vS = dg.GetType().GetField( _
                                    "m_sbVert", Reflection.BindingFlags.NonPublic _
                                      Or Reflection.BindingFlags.Instance _
                                      Or Reflection.BindingFlags.GetField).GetValue(dg)
                        Dim hS As HScrollBar
                        hS = dg.GetType().GetField( _
                                    "m_sbHorz", Reflection.BindingFlags.NonPublic _
                                      Or Reflection.BindingFlags.Instance _
                                      Or Reflection.BindingFlags.GetField).GetValue(dg)
                        ' Scroll bar thickness is set to a fixed 10 rather than doubled, which
                        ' leaves more room for the doubled columns.
                        vS.Width = 10
                        hS.Height = 10
                        dg.Refresh()
                    End If
                End If
                ctrl1.Width = (ctrl1.Width * 2)
                ctrl1.Left = (ctrl1.Left * 2)
                ctrl1.Top = (ctrl1.Top * 2)

                ' Recursion handles panels and other containers. It reaches the controls inside
                ' the panels added by DodajPanel.
                ResizeControls(ctrl1)
            Next
            If Ctrl.ContextMenu IsNot Nothing Then
                Dim KonM As ContextMenu = Ctrl.ContextMenu
                Dim ii As Integer
                For ii = 0 To KonM.MenuItems.Count - 1


                Next
                KonM = Nothing
            End If
        End If
    End Sub
#End Region

#Region " Forme panels/tabovi "
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below receive each panel's BaraIzlez and
    ''' BaraIzmDok events.
    ''' </summary>
    Private WithEvents pnlGlava As pnlGlavaDok
    Private WithEvents pnlStavki As pnlPopStav
    Private WithEvents pnlMeni As pnlGlavnoMeni
    Private WithEvents pnlIzv As pnlIzvestai

    Private PorakaAzur As JaviPor
    Private PorakaPec As JaviPor
    Private PorakaPrenos As JaviPor
    Private PorakaObrab As JaviPor

#End Region

#Region "Proc pnlGlava"

    ''' <summary>
    ''' From the header: Napred goes to the items tab, Kraj asks before closing, and NovaLista
    ''' starts an empty document. Any other status just refocuses the header.
    ''' </summary>
    Private Sub pnlGlava_BaraIzlez(ByVal IzlStatus As IzlezniStatusi) Handles pnlGlava.BaraIzlez
        If IzlStatus = IzlezniStatusi.Napred Then
            TabCel.SelectedIndex = 1
            pnlStavki.Focus()
        ElseIf IzlStatus = IzlezniStatusi.Kraj Then
            BaraKraj()
        ElseIf IzlStatus = IzlezniStatusi.NovaLista Then
            PocniNovDokPrazen()
        Else
            pnlGlava.Focus()
        End If

    End Sub


#End Region

#Region "Proc pnlStavki"
    ''' <summary>
    ''' From the items tab: Nazad returns to the header, and Napred opens frmPratiGPRS modally.
    ''' After that dialog closes, the form stays on the items tab. Other statuses are ignored.
    ''' </summary>
    Private Sub pnlStavki_BaraIzlez(ByVal IzlStatus As IzlezniStatusi) Handles pnlStavki.BaraIzlez
        Dim IzlezniStatus As IzlezniStatusi = IzlStatus
        If IzlezniStatus = IzlezniStatusi.Nazad Then
            TabCel.SelectedIndex = 0
            pnlGlava.Focus()
        ElseIf IzlezniStatus = IzlezniStatusi.Napred Then
            Dim prati1 As frmPratiGPRS = New frmPratiGPRS("Prati")
            prati1.ShowDialog()

        End If
    End Sub
#End Region

#Region "Proceduri Potvrda  Azuriranje  Pecatenje "
    Private Enum VidGreskaProverkaDok
        NemaGreska = 0
        NemaTipDok = 1
        NemaKomint = 2
        Greska = 3
    End Enum

    ''' <summary>
    ''' A plain Potvrda uses zero copies, and every other status uses one. That count drives both
    ''' the print counter in NapolniDokrSite and Pecati_Kopii. For example, PotvrdaPecati with
    ''' Br_Pec 3 saves Br_Pec 4, while Potvrda saves 3.
    ''' </summary>
    Private Function ProceduraNaPotvrda(ByVal IzlStatus As IzlezniStatusi) As VidGreskaProverkaDok
        Dim KojPanelGreska As OpstPanel, KojPanelIndex As Integer
        Dim NeNapolniDok As Boolean = True
        Dim DaBaraIzmDokr As Boolean, IzlezniStatus As IzlezniStatusi
        Dim BrPecKopii As Integer

        Dim wDokrSite As BazaPopisCE.PopisPolinja

        If IzlStatus = IzlezniStatusi.Potvrda Then
            BrPecKopii = 0
        Else
            BrPecKopii = 1
            If BrPecKopii <= 0 Then
                BrPecKopii = 1
            End If
        End If

        ' On failure, PotvrdiMatDok has already moved to the failing tab. The document is left as
        ' it is, so the user can correct it.
        If NeNapolniDok AndAlso Not PotvrdiMatDok(IzlStatus, wDokrSite, BrPecKopii) Then
            Return VidGreskaProverkaDok.Greska
        End If

        ' PotvrdaPecSamoUpl saves without passing through Pecati_Kopii.
        If NeNapolniDok AndAlso (IzlStatus <> IzlezniStatusi.PotvrdaPecSamoUpl) Then
            Pecati_Kopii(BrPecKopii, wDokrSite, IzlStatus)
        End If


        IzlezniStatus = IzlezniStatusi.Nisto
        ' Clears both panels after a successful save. From here on, the saved values exist only in
        ' wDokrSite.
        PocniNovDok()
        If IzlezniStatus = IzlezniStatusi.Potvrda OrElse IzlezniStatus = IzlezniStatusi.Izmeni OrElse IzlezniStatus = IzlezniStatusi.PotvrdaINeg Then
            CistoBaraIzmDok(wDokrSite)
            If IzlezniStatus = IzlezniStatusi.Potvrda OrElse IzlezniStatus = IzlezniStatusi.PotvrdaINeg Then
                If Not PotvrdiMatDok(IzlStatus, wDokrSite, 0) Then
                    Return VidGreskaProverkaDok.Greska
                Else
                    PocniNovDok()
                End If
            Else
                TabCel.SelectedIndex = 0
                pnlGlava.Focus()
            End If
        ElseIf IzlezniStatus = IzlezniStatusi.Nazad Then
            CistoBaraIzmDok(wDokrSite)
            pnlStavki.Focus()
        End If


        Return VidGreskaProverkaDok.NemaGreska
    End Function
    ''' <summary>
    ''' Validates, then either saves or, for a database document that cannot be changed, only fills
    ''' wDokrSite from the panel and counts that as success. On a validation error, it selects the
    ''' tab and focuses the panel that ProveriDokCistoMat returned.
    ''' </summary>
    Private Function PotvrdiMatDok(ByVal IzlStatus As IzlezniStatusi, ByRef wDokrSite As BazaPopisCE.PopisPolinja, ByVal wKopii As Integer) As Boolean
        Dim KojPanelIndex As Integer
        Dim KojPanelGreska As OpstPanel

        If Not ProveriDokCistoMat(KojPanelGreska, KojPanelIndex, True) Then
            TabCel.SelectedIndex = KojPanelIndex
            KojPanelGreska.Focus()
            Return False
        End If

        Dim DaToBaza As Boolean = False

        If pnlGlava.SostMask = UnvMask.SostMaskCE.DefiniranOdBaza AndAlso Not pnlGlava.MozeDaSeMenuva Then
            DaToBaza = True
        End If

        Dim wUspesnoNapolnet As Boolean = False


        If DaToBaza Then
            NapolniDokrSite(wDokrSite, wKopii)
            wUspesnoNapolnet = True
        Else
            PorakaAzur.Javi()
            ' Lets the message paint before the blocking database work starts.
            Application.DoEvents()

            wUspesnoNapolnet = PotvrdiDok(wDokrSite, wKopii)
            PorakaAzur.Brisi()
        End If

        Return wUspesnoNapolnet
    End Function

    Private Sub Pecati_Kopii(ByVal wKopii As Integer, ByVal wDokrSite As BazaPopisCE.PopisPolinja, ByVal IzlStatus As IzlezniStatusi)

        If wKopii <= 0 Then
            Return
        End If

    End Sub

    ''' <summary>
    ''' Returns, through ByRef, the panel and tab index where a problem was found, so the caller can
    ''' focus it. DaJaviPor decides whether the error text is shown.
    ''' </summary>
    Private Function ProveriDokCistoMat(ByRef KojPanelGreska As OpstPanel, ByRef KojPanelIndex As Integer, ByVal DaJaviPor As Boolean) As Boolean

        Dim GMes As String = ""

        Dim UspesnoProv As Boolean = True
        If Not UspesnoProv Then
            If DaJaviPor Then
                MsgBox("Greska: " + GMes)
            End If
        End If
        Return UspesnoProv
    End Function


#End Region

    ''' <summary>
    ''' Selecting tab 0 raises SelectedIndexChanged, which focuses the header. OdnovoDok then resets
    ''' both panels, and NajdiAktPopis runs on the cleared header.
    ''' </summary>
    Private Sub PocniNovDok()
        TabCel.SelectedIndex = 0
        OdnovoDok()

        pnlGlava.NajdiAktPopis()

    End Sub

    ''' <summary>
    ''' Marks the header DefiniranNov before resetting it, so the next PotvrdiDok inserts with a new
    ''' ID instead of updating. Both panels are made editable again.
    ''' </summary>
    Private Sub OdnovoDok()

        pnlGlava.SostMask = UnvMask.SostMaskCE.DefiniranNov
        pnlGlava.OdnovoDok()

        pnlStavki.OdnovoDok()

        pnlGlava.SiteReadOnly(False)
        pnlStavki.SiteReadOnly(False)
    End Sub


    ''' <summary>
    ''' Deletes the current document: first its item rows, then its header, in one transaction. The
    ''' transaction is committed only when both deletes succeed. Any exception shows its message and
    ''' returns False.
    ''' </summary>
    Private Function BrisiTekDok() As Boolean
        Dim UspesnoBrisi As Boolean = False
        Dim sqlTransCE As SqlServerCe.SqlCeTransaction
        Dim sFirm, stBroj As String
        sFirm = modPrv.TekovnaOrgEd
        stBroj = pnlGlava.BrojLista.ToString
        Try

            Dim nRows As Integer
            Dim dbMatStPop() As BazaPopListiCE.PopListiPolinja
            nRows = BazaPopListiCE.ZemiStr(False, sFirm, stBroj, dbMatStPop, Nothing)
            ' A negative row count is treated as no existing item rows, and Nothing is passed on
            ' to BrisiPopListi.
            If nRows < 0 Then
                dbMatStPop = Nothing
            End If

            sqlTransCE = cn.BeginTransaction

            ' Items are removed before the header. If the item delete fails, the header delete is
            ' not attempted.
            UspesnoBrisi = BazaPopListiCE.BrisiPopListi(sqlTransCE, sFirm, stBroj, dbMatStPop)
            If UspesnoBrisi Then
                UspesnoBrisi = BazaPopisCE.BrisiPopis(sqlTransCE, sFirm, stBroj)
            End If

            If UspesnoBrisi Then
                sqlTransCE.Commit()
            Else
                sqlTransCE.Rollback()
            End If

        Catch ee As Exception
            MessageBox.Show(ee.Message)
            UspesnoBrisi = False
        End Try

        Return UspesnoBrisi
    End Function


    ''' <summary>
    ''' Copies the header panel into the record and returns it through ByRef. Br_Pec goes up by one
    ''' only when copies are requested: panel value 2 with Kopii 1 gives 3, and with Kopii 0 it
    ''' stays 2.
    ''' </summary>
    Private Sub NapolniDokrSite(ByRef wDokrSite As BazaPopisCE.PopisPolinja, ByVal Kopii As Integer)
        wDokrSite.Sifra_Oe = Konv.TxtVoInt(TekovnaOrgEd)
        wDokrSite.Broj_Lista = pnlGlava.BrojLista
        wDokrSite.Datum = pnlGlava.DatumPopis
        wDokrSite.Opis = pnlGlava.Opis
        wDokrSite.Br_Pec = pnlGlava.BrPec
        If Kopii > 0 Then
            wDokrSite.Br_Pec = wDokrSite.Br_Pec + 1

        End If


        wDokrSite.Prenesen = pnlGlava.ePrenesen
        wDokrSite.PopisId = pnlGlava.ListaID

    End Sub

    ''' <summary>
    ''' Saves the current document and returns True only if every write succeeded and the
    ''' transaction was committed. A document loaded from the database has its old item rows
    ''' deleted, its header updated and the current rows inserted, so the stored item set is
    ''' replaced whole. A new document takes the next ID, saves its header and then inserts its
    ''' rows.
    ''' </summary>
    Private Function PotvrdiDok(ByRef wDokrSite As BazaPopisCE.PopisPolinja, ByVal Kopii As Integer) As Boolean
        NapolniDokrSite(wDokrSite, Kopii)

        Dim sqlTransCE As SqlServerCe.SqlCeTransaction
        Dim UspesnoBaza As Boolean = False


        Dim UspesnoZacuvanoBaza, DenovoDef As Boolean

        Try

            Dim rTmp, nRows As Integer
            Dim stOe, stBroj As String
            Dim dbMatStPop() As BazaPopListiCE.PopListiPolinja
            stOe = wDokrSite.Sifra_Oe.ToString
            stBroj = pnlGlava.BrojLista.ToString
            DenovoDef = True

            If pnlGlava.SostMask = UnvMask.SostMaskCE.DefiniranOdBaza Then
                nRows = BazaPopListiCE.ZemiStr(False, stOe, stBroj, dbMatStPop, Nothing)
                ' A negative row count means there are no existing item rows to delete, so Nothing
                ' is passed on.
                If nRows < 0 Then
                    dbMatStPop = Nothing
                End If
            Else
                rTmp = BazaPopisCE.SledenId()
                ' An ID of 0 or less stops the save before any transaction is opened.
                ' UspesnoZacuvanoBaza stays False, so the call returns False.
                If rTmp <= 0 Then
                    System.Windows.Forms.MessageBox.Show("Ne mozam da najdam nareden ID")
                    DenovoDef = False
                Else
                    wDokrSite.PopisId = rTmp
                End If
            End If


            If DenovoDef Then


                sqlTransCE = cn.BeginTransaction
                ' UspesnoBaza is True only while the transaction is open and unfinished. The catch
                ' blocks roll back only in that window, and resetting it after Commit or Rollback
                ' keeps them from ending the transaction a second time.
                UspesnoBaza = True

                If pnlGlava.SostMask = UnvMask.SostMaskCE.DefiniranOdBaza Then
                    UspesnoZacuvanoBaza = BazaPopListiCE.BrisiPopListi(sqlTransCE, stOe, stBroj, dbMatStPop)
                    If UspesnoZacuvanoBaza Then
                        UspesnoZacuvanoBaza = BazaPopisCE.IzmeniPopis(stOe, stBroj, wDokrSite)
                    End If
                    If UspesnoZacuvanoBaza Then
                        UspesnoZacuvanoBaza = ZacuvajPopListi(sqlTransCE, wDokrSite)
                    End If
                Else
                    UspesnoZacuvanoBaza = BazaPopisCE.ZacuvajPopis(wDokrSite)
                    ' Refills the header from the saved record, so the panel now carries the newly
                    ' assigned PopisId.
                    pnlGlava.NapolniPolinja(wDokrSite)
                    If UspesnoZacuvanoBaza Then
                        UspesnoZacuvanoBaza = ZacuvajPopListi(sqlTransCE, wDokrSite)
                    End If
                End If

                If UspesnoZacuvanoBaza Then
                    sqlTransCE.Commit()
                Else
                    sqlTransCE.Rollback()
                End If
                UspesnoBaza = False
            End If


        Catch ee As SqlServerCe.SqlCeException
            If UspesnoBaza Then
                sqlTransCE.Rollback()
            End If
            UnvCE.PrikaziCEGreska(ee)
        Catch ee As Exception
            If UspesnoBaza Then
                sqlTransCE.Rollback()
            End If
            MessageBox.Show(ee.Message)

        End Try

        Return UspesnoZacuvanoBaza
    End Function
#Region "Tekstualna Snimi R12"

    ''' <summary>
    ''' Inserts one row per item with a non-blank Sifra_Art, copying org unit, list number and
    ''' PopisID from the header record. One structure is reused, and only Sifra_Art changes per row.
    ''' Rows "A", "" and "B" give two inserts. An empty table returns True with no insert.
    ''' </summary>
    Private Function ZacuvajPopListi(ByVal sqlTransCE As SqlServerCe.SqlCeTransaction, ByVal wDokrSite As BazaPopisCE.PopisPolinja) As Boolean

        Dim i, rRows As Integer
        Dim sArt As String
        Dim wStav As BazaPopListiCE.PopListiPolinja
        Dim r As DataRow
        Dim tblSt As DataTable = pnlStavki.TabStavki
        rRows = tblSt.Rows.Count
        Dim UspesnoZac As Boolean = False


        wStav.Sifra_Oe = wDokrSite.Sifra_Oe
        wStav.Broj_Lista = wDokrSite.Broj_Lista
        wStav.PopisID = wDokrSite.PopisId

        Dim ImaGreska As Boolean = False


        For i = 0 To rRows - 1
            r = tblSt.Rows(i)

            sArt = (r.Item("Sifra_Art")).ToString.Trim

            ' Blank item codes are skipped, not treated as errors.
            If sArt <> "" Then
                wStav.Sifra_Art = sArt
                ' The first failed insert stops the loop. ImaGreska then makes the function
                ' return False, and the caller rolls back.
                If Not BazaPopListiCE.ZacuvajPopListi(sqlTransCE, wStav) Then
                    ImaGreska = True
                    Exit For
                End If
            End If


        Next

        If ImaGreska Then
            UspesnoZac = False


        Else
            UspesnoZac = True
        End If

        Return UspesnoZac
    End Function
#End Region




    Private Sub PecatiDok(ByVal wDokrSite As BazaPopisCE.PopisPolinja, ByVal NaParce As Boolean)


    End Sub
    ''' <summary>
    ''' These properties expose the header panel's values to other code. Only PopisID, Cepnat and
    ''' SostMask can be written.
    ''' </summary>
    Public ReadOnly Property MozeDaSeMenuva() As Boolean
        Get
            Return pnlGlava.MozeDaSeMenuva()
        End Get
    End Property

    Public ReadOnly Property tblStavkitePopListi() As DataTable
        Get
            Return pnlStavki.TabStavki

        End Get

    End Property

    Public ReadOnly Property Broj_Lista() As Integer
        Get
            Return pnlGlava.BrojLista
        End Get
    End Property

    Public ReadOnly Property Opis() As String
        Get
            Return pnlGlava.Opis
        End Get
    End Property

    Public ReadOnly Property Prenesen() As String
        Get
            Return pnlGlava.ePrenesen
        End Get
    End Property

    Public ReadOnly Property Br_Pec() As Integer
        Get
            Return pnlGlava.BrPec
        End Get
    End Property

    Public Property PopisID() As Integer
        Get
            Return pnlGlava.ListaID
        End Get
        Set(ByVal Vrednost As Integer)
            pnlGlava.ListaID = Vrednost
        End Set
    End Property


    Public ReadOnly Property DatumPopis() As Date
        Get
            Return pnlGlava.DatumPopis
        End Get
    End Property

    Public Property Cepnat() As Boolean
        Get
            Return pnlGlava.Cepnat
        End Get
        Set(ByVal Value As Boolean)
            pnlGlava.Cepnat = Value
        End Set
    End Property

    Public Property SostMask() As UnvMask.SostMaskCE
        Get
            Return pnlGlava.SostMask
        End Get
        Set(ByVal Value As UnvMask.SostMaskCE)
            pnlGlava.SostMask = Value
        End Set
    End Property


    Private Sub pnlGlava_BaraIzmDok(ByVal KojDokr As BazaPopisCE.PopisPolinja) Handles pnlGlava.BaraIzmDok
        CistoBaraIzmDok(KojDokr)
    End Sub

    ''' <summary>
    ''' Loads a stored document into both panels and marks it DefiniranOdBaza, so the next save
    ''' updates it instead of inserting a new one. The read-only decision is taken only after all
    ''' header fields are set.
    ''' </summary>
    Private Sub CistoBaraIzmDok(ByVal KojPopis As BazaPopisCE.PopisPolinja)
        OdnovoDok()
        pnlGlava.NapolniPolinja(KojPopis)
        pnlStavki.NapolniPolinja(KojPopis)

        pnlGlava.SostMask = UnvMask.SostMaskCE.DefiniranOdBaza
        pnlGlava.BrojLista = KojPopis.Broj_Lista
        pnlGlava.BrPec = KojPopis.Br_Pec
        pnlGlava.ePrenesen = KojPopis.Prenesen
        pnlGlava.ListaID = KojPopis.PopisId

        If Not pnlGlava.MozeDaSeMenuva Then
            pnlGlava.SiteReadOnly(True)
            pnlStavki.SiteReadOnly(True)
        Else
            pnlGlava.SiteReadOnly(False)
            pnlStavki.SiteReadOnly(False)
        End If
    End Sub

    ''' <summary>
    ''' Asks one of two questions, each defaulting to No. It returns True only when the user
    ''' confirms.
    ''' </summary>
    Private Function DaliDaBrise(ByVal PonistiIzmena As Boolean) As Boolean

        Dim Brisi As Boolean = False
        If PonistiIzmena Then
            If Msg.Pras("k-da-se-ponistat-izm", DaNe.Ne) Then
                Brisi = True
            End If
        Else
            If Msg.Pras("k-da-se-izbrise", DaNe.Ne) Then
                Brisi = True
            End If

        End If
        Return Brisi
    End Function

    ''' <summary>
    ''' Shared by the menu and reports tabs. Kraj asks before exiting, and any other status returns
    ''' to the header.
    ''' </summary>
    Private Sub pnlMeni_BaraIzlez(ByVal IzlStatus As IzlezniStatusi) Handles pnlMeni.BaraIzlez, pnlIzv.BaraIzlez
        If IzlStatus = IzlezniStatusi.Kraj Then
            BaraKraj()
        Else
            TabCel.SelectedIndex = 0
            pnlGlava.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Closes only after confirmation. Closing then disposes the keypad.
    ''' </summary>
    Private Sub BaraKraj()
        If Msg.Pras("k-izlez-od-progr", DaNe.Ne, True) Then
            Close()
        End If
    End Sub


    ''' <summary>
    ''' Puts focus on the first field of the page just selected: 0 header, 1 items, 2 menu, 3 reports.
    ''' </summary>
    Private Sub TabCel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabCel.SelectedIndexChanged

        If TabCel.SelectedIndex = 2 Then
            pnlMeni.FokusPrv()
        ElseIf TabCel.SelectedIndex = 3 Then
            pnlIzv.FokusPrv()
        ElseIf TabCel.SelectedIndex = 0 Then
            ' Tab 0 is also selected from code (PocniNovDok and the exit handlers), and this
            ' branch gives the header its first field through FokusPrvPrekuTab.
            pnlGlava.FokusPrvPrekuTab()
        ElseIf TabCel.SelectedIndex = 1 Then
            pnlStavki.FokusPrv()
        End If

    End Sub

    Public WithEvents MojBarKodLok As IfcBarKodUnv

    ''' <summary>
    ''' Scanned codes always go to the items panel, whichever tab is showing.
    ''' </summary>
    Private Sub MojBarKod_ProcitanKodArtikl(ByVal BarKodot As String) Handles MojBarKodLok.ProcitanKodArtikl
        pnlStavki.ProcitanKodArt(BarKodot)
    End Sub

    ''' <summary>
    ''' Sets each item's quantity from the first row of dsSoZalihi.Tables(0) whose Art matches its
    ''' code, using the Predlog column. Rows with no match or a zero suggestion are deleted.
    ''' Example: items A and B, where the table has only A with Predlog 5, give A Kolic 5 and delete
    ''' B.
    ''' </summary>
    Private Sub StaviPredlozeniStavki(ByVal dsSoZalihi As DataSet)
        Dim TabStavki, tblSoZalihi As DataTable
        Dim rowsTabSt, rowsTblSoZal As Integer
        Dim i, j As Integer
        Dim wArt As String
        Dim MnozSostoj As Decimal
        Dim ImaIzbrisani, bNula As Boolean
        Dim rr As DataRow
        TabStavki = pnlStavki.TabStavki
        rowsTabSt = TabStavki.Rows.Count
        tblSoZalihi = dsSoZalihi.Tables(0)
        rowsTblSoZal = tblSoZalihi.Rows.Count

        ImaIzbrisani = False

        i = 0
        Do While i <= rowsTabSt - 1
            rr = TabStavki.Rows(i)
            wArt = (rr.Item("Sifra_Art")).ToString.Trim
            If wArt <> "" Then
                MnozSostoj = 0
                For j = 0 To rowsTblSoZal - 1
                    If Konv.ObjVoStr(tblSoZalihi.Rows(j).Item("Art")) = wArt Then
                        ' Only the first matching row counts, because Exit For stops the search.
                        MnozSostoj = Konv.TxtVoDec(Konv.ObjVoStr(tblSoZalihi.Rows(j).Item("Predlog")))
                        Exit For
                    End If
                Next
                bNula = False

                If (MnozSostoj) = 0 Then
                    bNula = True
                End If

                ' After a delete, i stays where it is and the row count goes down by one.
                ' Otherwise i moves to the next row.
                If bNula Then
                    TabStavki.Rows(i).Delete()
                    ImaIzbrisani = True
                    rowsTabSt = rowsTabSt - 1
                Else
                    TabStavki.Rows(i).Item("Kolic") = MnozSostoj
                    i = i + 1
                End If

            Else
                i = i + 1
            End If
        Loop

        ' AcceptChanges runs only when a row was deleted. It also accepts the Kolic edits made in
        ' the same pass.
        If ImaIzbrisani Then
            TabStavki.AcceptChanges()
        End If


    End Sub

    Public Sub PocniNovDokPrazen()
        PocniNovDok()
    End Sub

    Public Shared ReadOnly Property BojaPozadinaRO() As System.Drawing.Color
        Get
            Return Color.FromArgb(204, 232, 214)
        End Get
    End Property

    Public Shared SymbKeyPad As Symbol.Keyboard.KeyPad
    ''' <summary>
    ''' Acts only when bit &amp;H80 of KeyState is set. The mask 1 &lt;&lt; 7 equals 128, which is
    ''' &amp;H80, so SetKeyState with False clears that same bit. SrediEscape then runs, after
    ''' pending messages have been processed by DoEvents.
    ''' </summary>
    Private Sub SymbKeyPad_KeyStateNotify(ByVal sender As Object, ByVal e As Symbol.Keyboard.KeyboardEventArgs)
        If (e.KeyState And &H80) <> &H0 Then
            Dim type As Integer = 1
            Dim mask As Integer = 1
            mask = mask << 7
            Application.DoEvents()

            SymbKeyPad.SetKeyState(type, mask, False)
            SrediEscape()

        End If

    End Sub

    ''' <summary>
    ''' Handles the key per tab. On the header, it only cancels an open selection (VoIzberiE). On
    ''' items and menu, it behaves like Nazad. On the reports tab, it does nothing.
    ''' </summary>
    Private Sub SrediEscape()

        If TabCel.SelectedIndex = 0 Then
            If pnlGlava.VoIzberiE Then
                pnlGlava.ForsBaraNistoOdIzberiDok()
            End If
        ElseIf TabCel.SelectedIndex = 1 Then
            pnlStavki_BaraIzlez(wMobPopis.frmGlavna.IzlezniStatusi.Nazad)
        ElseIf TabCel.SelectedIndex = 2 Then
            pnlMeni_BaraIzlez(wMobPopis.frmGlavna.IzlezniStatusi.Nazad)


        End If

    End Sub

    ''' <summary>
    ''' Releases the keypad created in DrugoInic, when there is one.
    ''' </summary>
    Private Sub frmGlavna_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Not SymbKeyPad Is Nothing Then
            SymbKeyPad.Dispose()
        End If
    End Sub
End Class
