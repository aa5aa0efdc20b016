' Keeps an in-memory table "ArtStavki" of lines, shows it in a DataGrid, and edits one row at a
' time, at index bTekovnaStavka, through the txtBrzArt, txtKolic and txtPakuv boxes. Each forward
' or back move goes through ZapisiIliBrisiStavka, then ResiTekovnaStavka. A row with a code and a
' positive Kolic is saved: ZapisiGlavaDok writes the header first, then ZapisiStavkaVoBaza writes
' the line keyed by Rbr. A blank code or zero Kolic deletes the line through BrisiStavka instead.
' ResiTekovnaStavka then clamps the index, appends a blank row when the index has reached the end,
' and loads that row into the boxes. The Dali_Pakuv setting decides whether txtPakuv is shown and
' when focus enters it, and BaraIzlez asks the host form to leave the panel.
Imports System.Data.SqlServerCE
Public Class pnlPopStav

    Public Sub New(ByVal VoForma As wMobPopis.frmGlavna)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        bVoForma = VoForma
        ' The table must exist before DrugoInic binds the grid to it and ResiTekovnaStavka adds
        ' the first blank row to it, so these two calls keep this order.
        InicArtStav()
        DrugoInic()
    End Sub

    Private Sub DrugoInic()
        ' Any setting other than "D" or "P", including a blank one, becomes "N", so the later
        ' checks only ever meet these three values.
        bDaliPakuv = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("Dali_Pakuv").Trim()

        If bDaliPakuv <> "D" Then
            If bDaliPakuv <> "P" Then
                bDaliPakuv = "N"
            End If
        End If

        bGridPrik = New DataGrid
        Me.Controls.Add(bGridPrik)
        With bGridPrik
            .Location = New Point(0, 0)

            ' The grid height depends on the device: 125 - 37 + 50 = 138 on the MC70, 125 - 30 + 3
            ' = 98 on a Pocket PC screen, and 125 - 7 = 118 otherwise.
            Dim Sirina As Integer = Screen.PrimaryScreen.WorkingArea.Width - 10
            Dim Visina As Integer = 125
            If KojUred = KoiUredi.SymbolMC70 Then
                Visina = Visina - 37
                .Size = New Size(Sirina + 10, Visina + 50)
                Visina = Visina + 4
            ElseIf Ured.PocketPC_Ekran Then
                Visina = Visina - 30
                .Size = New Size(Sirina, Visina + 3)
                Visina = Visina + 4
            Else
                .Size = New Size(Sirina, Visina - 7)
            End If

            Dim gridStyle As Windows.Forms.DataGridTableStyle
            gridStyle = New DataGridTableStyle
            ' A DataGrid applies a table style only when MappingName equals the name of the bound
            ' table, so this must match the "ArtStavki" name given in InicArtStav.
            gridStyle.MappingName = "ArtStavki"

            UnvGrid.DodajStilKolona("Sifra_Art", "k-sifra", 66, gridStyle)
            UnvGrid.DodajStilKolona("ImeArt", "k-ime", 105, gridStyle)
            UnvGrid.DodajStilKolona("Kolic", "k-krt-kolic", 50, gridStyle)
            UnvGrid.DodajStilKolona("Pakuv", "k-pakuv", 21, gridStyle)
            UnvGrid.DodajStilKolona("Rbr", "k-rbr", 21, gridStyle)

            .TableStyles.Add(gridStyle)
            .DataSource = tblArtStav
        End With

        ' The code box sits 5 pixels below the grid, so its position follows whichever grid height
        ' was chosen above.
        txtBrzArt = New OpstBrzArt(Me, bVoForma, 72, bGridPrik.Bottom + 5, 85, ResNasi.Daj("artikl") + ":")

        Dim nL As Integer = txtBrzArt.Bottom + 5
        ' With DaliResize "D", the Kolic row and the buttons under it are pulled up by 20 pixels.
        If DaliResize = "D" Then
            nL = nL - 20
        End If

        txtKolic = New OpstParLblTxt(Me, 72, nL, 50, ResNasi.Daj("kolic") + ":")
        txtPakuv = New OpstParLblTxt(Me, 72, txtKolic.Top, 35, ResNasi.Daj("pakuv") + ":")
        ' In both the "D" and "P" modes the two boxes share one row: Pakuv moves left to x = 20
        ' and the Kolic label moves to x = 58. In "N" mode the Pakuv box is hidden.
        If bDaliPakuv = "D" OrElse bDaliPakuv = "P" Then
            txtPakuv.Location = New Point(20, txtPakuv.Location.Y)
            txtPakuv.lblPole.Text = ResNasi.Daj("p") + ":"   'p
            txtKolic.lblPole.Location = New Point(58, txtKolic.Location.Y)
            txtKolic.lblPole.Text = ResNasi.Daj("k") + ":"
        Else
            txtPakuv.Vidliv(False)
        End If

        Dim visOp As Integer
        Dim OdgorePoz As Integer
        Dim visPom As Integer
        Dim OffsetDodPozicNaKomande As Integer

        visOp = 25      'visina na opstii kopcinja

        OdgorePoz = 0

        visPom = txtKolic.Bottom + 1

        OffsetDodPozicNaKomande = 0

        If DaliResize = "D" Then
            visPom = visPom - 20
        End If

        ' The buttons hang below the Kolic row. With visPom = txtKolic.Bottom + 1, the first and
        ' last buttons sit at visPom, the delete button 30 pixels lower, and the arrow buttons at
        ' 10 and 30 pixels lower.
        cmdOdPocetok = New OpstButtonLok(Me, 5, OdgorePoz + visPom + OffsetDodPozicNaKomande, 60, visOp, "k-prv")
        cmdNaKraj = New OpstButtonLok(Me, 70, OdgorePoz + visPom + OffsetDodPozicNaKomande, 60, visOp, "k-posl")
        cmdBrisiStav = New OpstButtonLok(Me, 70, OdgorePoz + visPom + OffsetDodPozicNaKomande + 30, 60, visOp, ResNasi.Daj("brisi"))
        cmdNazad = New OpstButtonLok(Me, 150, OdgorePoz + visPom + OffsetDodPozicNaKomande + 10, 80, visOp - 10, "<-")
        cmdForward = New OpstButtonLok(Me, 150, OdgorePoz + visPom + 30 + OffsetDodPozicNaKomande, 80, visOp, "->")

        ' Selecting the whole text on focus lets a new value typed into a box replace the old one.
        AddHandler txtBrzArt.GotFocus, AddressOf Selekt_GotFocus
        AddHandler txtKolic.GotFocus, AddressOf Selekt_GotFocus
        AddHandler txtPakuv.GotFocus, AddressOf Selekt_GotFocus

        ' On the still empty table, index 0 makes ResiTekovnaStavka add the first blank row, with
        ' Rbr "1".
        bTekovnaStavka = 0
        ResiTekovnaStavka()

        FokusirajNajprvotoNestoPriVlezVoOvojPanel(False)
    End Sub

    ''' <summary>
    ''' Kolic and Pakuv are Decimal columns and Rbr is a string column. The grid binds to this
    ''' table, and other code reaches it through TabStavki.
    ''' </summary>
    Private Sub InicArtStav()
        dsArtStav = New DataSet
        tblArtStav = dsArtStav.Tables.Add("ArtStavki")
        Dim NewColumn As New DataColumn("Sifra_Art", Type.GetType("System.String"))
        tblArtStav.Columns.Add(NewColumn)

        NewColumn = New DataColumn("ImeArt", Type.GetType("System.String"))
        tblArtStav.Columns.Add(NewColumn)

        NewColumn = New DataColumn("Kolic", Type.GetType("System.Decimal"))
        tblArtStav.Columns.Add(NewColumn)

        NewColumn = New DataColumn("Pakuv", Type.GetType("System.Decimal"))
        tblArtStav.Columns.Add(NewColumn)

        NewColumn = New DataColumn("Rbr", Type.GetType("System.String"))
        tblArtStav.Columns.Add(NewColumn)
    End Sub

    ''' <summary>
    ''' Clears the boxes and the rows for a new document. With the index at 0, ResiTekovnaStavka
    ''' leaves exactly one blank row.
    ''' </summary>
    Public Sub OdnovoDok()

        txtBrzArt.Odnovo()
        txtKolic.Text = ""
        txtPakuv.Text = ""
        tblArtStav.Rows.Clear()
        bTekovnaStavka = 0
        ResiTekovnaStavka()
    End Sub

    ''' <summary>
    ''' Moves focus backwards: from Kolic to Pakuv when Pakuv is entered, otherwise to the code box,
    ''' and from Pakuv to the code box. SkoknaOd records where focus came from. For any other
    ''' control the function returns Nothing and moves no focus.
    ''' </summary>
    Public Overrides Function PrethodnaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control

        Dim wRecenKontr As Windows.Forms.Control = Nothing

        If Kontrola Is txtKolic Then
            If TrebaDaVlezeVoPakuv() Then
                wRecenKontr = txtPakuv
            Else
                wRecenKontr = txtBrzArt
            End If
            SkoknaOd = KoiSkoknaOd.Kolic
        ElseIf Kontrola Is txtPakuv Then
            wRecenKontr = txtBrzArt
            SkoknaOd = KoiSkoknaOd.Pakuv
        Else
            SkoknaOd = KoiSkoknaOd.Nekade
            Return Nothing
        End If

        If wRecenKontr IsNot Nothing Then
            wRecenKontr.Focus()
        End If

        Return wRecenKontr
    End Function

    ''' <summary>
    ''' Moves focus forwards. Leaving the code box hides its lookup grid, runs NajdiPrv, and goes to
    ''' Pakuv or Kolic as TrebaDaVlezeVoPakuv decides. Leaving Kolic returns to the code box without
    ''' saving, because saving happens in the key handlers.
    ''' </summary>
    Public Overrides Function SlednaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control

        Dim wRecenKontr As Windows.Forms.Control = Nothing

        If Kontrola Is txtBrzArt Then
            If TrebaDaVlezeVoPakuv() Then
                wRecenKontr = txtPakuv
            Else
                wRecenKontr = txtKolic
            End If
            txtBrzArt.PrikSkrijGrid(False)
            txtBrzArt.NajdiPrv()

            SkoknaOd = KoiSkoknaOd.BrzArt
        ElseIf Kontrola Is txtPakuv Then
            If TrebaDaVlezeVoKolic() Then
                wRecenKontr = txtKolic
                SkoknaOd = KoiSkoknaOd.Pakuv
            Else
                ' When Kolic needs no entry, Pakuv is treated as if Kolic had been left, so focus
                ' goes straight back to the code box.
                Return SlednaKontrola(txtKolic)
            End If
        ElseIf Kontrola Is txtKolic Then
            wRecenKontr = txtBrzArt
            SkoknaOd = KoiSkoknaOd.Kolic
        Else
            SkoknaOd = KoiSkoknaOd.Nekade
            Return Nothing
        End If

        If wRecenKontr IsNot Nothing Then
            wRecenKontr.Focus()
        End If

        Return wRecenKontr
    End Function

    Private Sub Selekt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim boxvo As TextBox = CType(sender, TextBox)
        boxvo.SelectAll()
    End Sub

    Private bVoForma As frmGlavna

    Private bIzlezenStatus As frmGlavna.IzlezniStatusi
    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property

    ''' <summary>
    ''' This is a zero-based row index into tblArtStav, and the Rbr written for a row is this index
    ''' + 1. The setter does not reload the boxes; that happens on the next ResiTekovnaStavka.
    ''' </summary>
    Private bTekovnaStavka As Integer
    Public Property TekovnaStavka() As Integer
        Get
            Return bTekovnaStavka
        End Get
        Set(ByVal value As Integer)
            bTekovnaStavka = value
        End Set
    End Property

    Private dsArtStav As DataSet
    Private tblArtStav As DataTable
    Public ReadOnly Property TabStavki() As DataTable
        Get
            Return tblArtStav
        End Get
    End Property

    ''' <summary>
    ''' Appends a blank row whose Rbr comes from bTekovnaStavka + 1. The row is added to the table
    ''' first and its values are filled in afterwards.
    ''' </summary>
    Private Sub ObezbRed(ByVal TekStav As Integer)

        Dim Fr As DataRow = tblArtStav.NewRow()

        tblArtStav.Rows.Add(Fr)

        With Fr
            .Item("Sifra_Art") = ""
            .Item("ImeArt") = ""
            .Item("Kolic") = 0
            .Item("Pakuv") = 0
            .Item("Rbr") = (bTekovnaStavka + 1).ToString
        End With
    End Sub

    ''' <summary>
    ''' Clamps the index, makes sure a row exists at it, and loads that row into the boxes. Example:
    ''' with 3 rows and the index at 3, ObezbRed appends a fourth row with Rbr "4", so the boxes
    ''' show an empty code and 0.
    ''' </summary>
    Private Sub ResiTekovnaStavka()

        If (tblArtStav.Rows Is Nothing) OrElse (tblArtStav.Rows.Count = 0) Then
            bTekovnaStavka = 0
            ObezbRed(bTekovnaStavka)
        Else
            If Not bTekovnaStavka >= 0 Then
                bTekovnaStavka = 0
                ObezbRed(bTekovnaStavka)
            Else
                If bTekovnaStavka >= tblArtStav.Rows.Count Then ObezbRed(bTekovnaStavka)
            End If
        End If

        ' DBNull is not Nothing, so DBNull values go through ToString and show as empty text.
        With tblArtStav.Rows.Item(bTekovnaStavka)
            If .Item("Sifra_Art") Is Nothing Then
                txtBrzArt.Text = ""
            Else
                txtBrzArt.Text = .Item("Sifra_Art").ToString
            End If
            If .Item("ImeArt") Is Nothing Then
                txtBrzArt.OpisPole = ""
            Else
                txtBrzArt.OpisPole = .Item("ImeArt").ToString
            End If
            If .Item("Kolic") Is Nothing Then
                txtKolic.Text = ""
            Else
                txtKolic.Text = .Item("Kolic").ToString
            End If
            If .Item("Pakuv") Is Nothing Then
                txtPakuv.Text = ""
            Else
                txtPakuv.Text = .Item("Pakuv").ToString
            End If
        End With

        If bTekovnaStavka >= 0 Then
            ' Any error from moving the grid cursor is ignored, so focus still returns to
            ' txtBrzArt.
            Try
                bGridPrik.CurrentRowIndex = bTekovnaStavka
            Catch
            End Try
        End If
        txtBrzArt.Focus()
    End Sub

    ''' <summary>
    ''' Nothing happens when the code box is blank. The grid row is updated only after the database
    ''' save succeeds, so a failed header or line save leaves the row as it was.
    ''' </summary>
    Private Sub ZapisiStavka()

        Dim Uspe As Boolean = False

        If txtBrzArt.Text.Trim <> "" Then
            If ZapisiGlavaDok() Then
                Uspe = ZapisiStavkaVoBaza()
            End If

            If Uspe Then
                With tblArtStav.Rows.Item(bTekovnaStavka)
                    Dim wSifra As String = txtBrzArt.Text.Trim
                    .Item("Sifra_Art") = wSifra
                    .Item("ImeArt") = txtBrzArt.OpisPole
                    ' Kolic is stored as the box text in the Decimal column, while Pakuv is
                    ' converted through Konv.TxtVoDec.
                    .Item("Kolic") = txtKolic.Text
                    .Item("Pakuv") = Konv.TxtVoDec(txtPakuv.Text)
                    .Item("Rbr") = (bTekovnaStavka + 1).ToString
                End With
            End If

        End If

    End Sub

    ''' <summary>
    ''' Removes the grid row first. The stored line with Rbr = bTekovnaStavka + 1 is deleted only
    ''' when the row held an article and such a line is found.
    ''' </summary>
    Private Sub BrisiStavka()

        If tblArtStav.Rows Is Nothing Then
            Exit Sub
        End If

        Dim vkupBr As Integer = tblArtStav.Rows.Count
        Dim VoDBSifra As String = ""
        If bTekovnaStavka >= 0 AndAlso bTekovnaStavka < vkupBr Then
            ' The code is read before the row is removed, because it decides below whether a
            ' stored line exists to delete.
            VoDBSifra = tblArtStav.Rows(bTekovnaStavka).Item("Sifra_Art").ToString
            tblArtStav.Rows.RemoveAt(bTekovnaStavka)
        End If
        ' AcceptChanges drops the removed row for good, so the next index lookups see the
        ' shortened table.
        tblArtStav.AcceptChanges()

        ' A row without an article has no stored line, so the database is left alone. An article
        ' box cleared on a stored line still deletes that line.
        If VoDBSifra.Trim = "" Then
            Exit Sub
        End If

        'per prv zemi gi zacuvanite opsipolinja
        'dokolku gi ima
        'bilo live na zapisiglavadok

        Dim BPopPol As BazaPopListiCE.PopListiPolinja
        Dim Tran As SqlCeTransaction

        Try

            ' The stored line is looked up by org unit, list number and Rbr = index + 1. If none
            ' is found, nothing is deleted in the database.
            If BazaPopListiCE.ZemiStrEdnoOS(modPrv.TekovnaOrgEd, bVoForma.Broj_Lista.ToString, _
                                                 bTekovnaStavka + 1, BPopPol) Then

                ' The delete and the Rbr shift share one transaction. Any exception rolls both
                ' back, so the stored lines are never left half renumbered.
                Tran = cn.BeginTransaction()
                BazaPopListiCE.BrisiPopListiEdnoOs(Tran, modPrv.TekovnaOrgEd, bVoForma.Broj_Lista.ToString, _
                                                    bTekovnaStavka + 1)
                ' The lines after it move up one, as their grid rows do, so Rbr stays row + 1.
                BazaPopListiCE.PomestiRbr(Tran, modPrv.TekovnaOrgEd, bVoForma.Broj_Lista.ToString, bTekovnaStavka + 1)

                Tran.Commit()
            Else
                Exit Sub
            End If

        Catch Ex As Exception
            Try
                Tran.Rollback()
            Catch ex2 As Exception

            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Writes the header only when the form is flagged Cepnat or the document is still
    ''' DefiniranNov. Otherwise it returns True, and the line can be saved without touching the
    ''' header.
    ''' </summary>
    Private Function ZapisiGlavaDok() As Boolean

        If bVoForma.Cepnat OrElse bVoForma.SostMask = UnvMask.SostMaskCE.DefiniranNov Then
            Dim BPopP As New BazaPopisCE.PopisPolinja
            With BPopP
                .Broj_Lista = bVoForma.Broj_Lista
                .Opis = bVoForma.Opis
                .Sifra_Oe = modPrv.TekovnaOrgEd

                Try
                    If bVoForma.SostMask = UnvMask.SostMaskCE.DefiniranNov Then
                        ' A new header takes the next id from BazaPopisCE.SledenId. An id of zero
                        ' or less stops the save, so no line is written either.
                        Dim ID As Integer = BazaPopisCE.SledenId()
                        If ID <= 0 Then
                            MessageBox.Show("Ne mozam da najdam nareden ID")

                            Return False
                        Else
                            .PopisId = ID
                        End If
                        .Datum = Date.Today
                        .Br_Pec = 0
                        .Prenesen = "N"

                        BazaPopisCE.ZacuvajPopis(BPopP)

                        ' Storing the id and switching to DefiniranOdBaza makes later lines update
                        ' this header instead of creating another one.
                        bVoForma.PopisID = ID

                        bVoForma.SostMask = UnvMask.SostMaskCE.DefiniranOdBaza

                    Else
                        .Datum = bVoForma.DatumPopis
                        .Br_Pec = bVoForma.Br_Pec
                        .Prenesen = bVoForma.Prenesen
                        .PopisId = bVoForma.PopisID

                        BazaPopisCE.IzmeniPopis(TekovnaOrgEd.ToString, bVoForma.Broj_Lista.ToString, BPopP)
                    End If
                    ' Cepnat is reset after a create or an update, so the header is not rewritten
                    ' on every line. Any exception returns False, and ZapisiStavka then skips the
                    ' line save.
                    bVoForma.Cepnat = False
                Catch ex As Exception
                    Return False
                End Try
            End With
        End If
        Return True
    End Function


    ''' <summary>
    ''' A code already in the grid row means the line was stored before. That line is replaced by a
    ''' delete plus an insert in one transaction. Otherwise the line is inserted as new, with Rbr =
    ''' index + 1 and Kolic parsed from the box.
    ''' </summary>
    Private Function ZapisiStavkaVoBaza() As Boolean
        Dim BPopStar As BazaPopListiCE.PopListiPolinja
        Dim Tran As SqlCeTransaction
        Dim BPop As BazaPopListiCE.PopListiPolinja
        Dim Uspe As Boolean = True
        Dim VoDBSifra As String = ""
        ' The index can point past the last row; then VoDBSifra stays empty and the line is
        ' treated as new.
        If bTekovnaStavka < tblArtStav.Rows.Count Then
            With tblArtStav.Rows(bTekovnaStavka)
                If Not .Item("Sifra_Art") Is Nothing Then VoDBSifra = .Item("Sifra_Art").ToString
            End With
        End If


        If txtBrzArt.Text.Trim <> "" Then
            With BPop
                .Broj_Lista = bVoForma.Broj_Lista
                .Sifra_Oe = TekovnaOrgEd
                .PopisID = bVoForma.PopisID
                .Sifra_Art = txtBrzArt.Text

                .Kolic = Konv.TxtVoDec(txtKolic.Text)
                .Rbr = bTekovnaStavka + 1

                Try
                    If VoDBSifra <> "" Then

                        If BazaPopListiCE.ZemiStrEdnoOS(modPrv.TekovnaOrgEd, bVoForma.Broj_Lista.ToString, _
                                                    bTekovnaStavka + 1, BPopStar) Then
                            Tran = cn.BeginTransaction()
                            If BazaPopListiCE.BrisiPopListiEdnoOs(Tran, modPrv.TekovnaOrgEd, bVoForma.Broj_Lista.ToString, _
                                                                    bTekovnaStavka + 1) Then

                                If BazaPopListiCE.ZacuvajPopListi(Tran, BPop) Then
                                    Tran.Commit()
                                Else
                                    Uspe = False
                                End If
                            Else
                                Uspe = False
                            End If
                            ' A failed delete or insert puts the stored line back.
                            If Not Uspe Then Tran.Rollback()
                            'sega imame izbrisano sre i modificirana staovka 
                            Exit Try
                        End If
                    End If

                    BazaPopListiCE.ZacuvajPopListi(Tran, BPop)

                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                    If Not Tran Is Nothing Then Tran.Rollback()
                    Uspe = False
                End Try

            End With
        End If

        Return Uspe

    End Function

#Region "Kopcinja"

    ''' <summary>
    ''' Raised with Nazad by Escape or the back button and with Napred by the forward button or the
    ''' "." key; the host decides what to do with it.
    ''' </summary>
    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)

    ''' <summary>
    ''' Records which box focus last left through SlednaKontrola or PrethodnaKontrola, so the
    ''' GotFocus handlers can send focus on to the right box.
    ''' </summary>
    Private Enum KoiSkoknaOd
        Nekade = 0
        BrzArt = 1
        Kolic = 2
        Pakuv = 3
    End Enum
    ''' <summary>
    ''' "D" enters Pakuv only when ImaKomerc is neither 0 nor 1, "P" always enters it, and "N" never
    ''' does and hides the box.
    ''' </summary>
    Dim bDaliPakuv As String = "N"

    Private WithEvents txtBrzArt As OpstBrzArt
    Private WithEvents txtKolic As OpstParLblTxt
    Private WithEvents txtPakuv As OpstParLblTxt
    Private SkoknaOd As KoiSkoknaOd = KoiSkoknaOd.Nekade

    Private Enum NapredNazad
        Napred = 0
        Nazad = 1
    End Enum

    Private WithEvents cmdOdPocetok As OpstButtonLok
    Private WithEvents cmdNaKraj As OpstButtonLok
    Private WithEvents cmdNazad As OpstButtonLok
    Private WithEvents cmdForward As OpstButtonLok
    Private WithEvents cmdBrisiStav As OpstButtonLok

    Private Sub txtBrzArt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBrzArt.KeyDown
        ' Up saves or deletes the current line going back, then loads the row the index now points
        ' at. Example: a valid line at index 2 is saved and row 1 is shown.
        If e.KeyCode = Keys.Up Then
            ZapisiIliBrisiStavka(NapredNazad.Nazad)
            ResiTekovnaStavka()
        ElseIf e.KeyCode = Keys.Escape Then
            CistoEscape()
        End If
    End Sub

    '1
    Private Sub txtKolic_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKolic.GotFocus
        ' When focus comes from the code box and Pakuv should be entered, Kolic hands focus on to
        ' Pakuv. The Pakuv handler below does the reverse.
        If SkoknaOd = KoiSkoknaOd.BrzArt AndAlso TrebaDaVlezeVoPakuv() Then
            txtPakuv.Focus()
        End If
    End Sub

    '2
    Private Sub txtPakuv_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPakuv.GotFocus
        If SkoknaOd = KoiSkoknaOd.BrzArt AndAlso Not TrebaDaVlezeVoPakuv() Then
            txtKolic.Focus()
        End If
    End Sub

    Private Sub txtKolic_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtKolic.KeyDown
        ' Enter, F23, or Down on a Pocket PC saves the line and moves to the next.
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.F23 OrElse _
            (e.KeyCode = Keys.Down AndAlso DaliPocketPC = "D") Then
            'zapis ne prasuva
            e.Handled = True
            ZapisiIliBrisiStavka(NapredNazad.Napred)
            ResiTekovnaStavka()
        ElseIf e.KeyCode = Keys.Escape Then
            CistoEscape()

        ElseIf e.KeyCode = Keys.Right Then
            ' With LevoDesnoIncr on, Right and Left step the value by one, for example 3 to 4 or 3
            ' to 2, and select it so the next digit replaces it.
            If frmGlavna.LevoDesnoIncr Then
                txtKolic.Text = (Konv.TxtVoDec(txtKolic.Text) + 1).ToString
                txtKolic.SelectAll()
                e.Handled = True
            End If
        ElseIf e.KeyCode = Keys.Left Then
            If frmGlavna.LevoDesnoIncr Then
                Dim Vred As Decimal = Konv.TxtVoDec(txtKolic.Text)
                If Vred >= 0 Then
                    txtKolic.Text = (Vred - 1).ToString
                    txtKolic.SelectAll()
                End If
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub txtKolic_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtKolic.KeyPress
        'za Kolic
        If Kopce.EnterEKakoCharUslovno(e.KeyChar) Then
            e.Handled = True
            ZapisiIliBrisiStavka(NapredNazad.Napred)
            ResiTekovnaStavka()

        ElseIf e.KeyChar = "." OrElse e.KeyChar = "#" Then
            If txtKolic.ReadOnly = True Then
                e.Handled = True
                CistoNapred()
            Else
                If txtKolic.Text.IndexOf(".") >= 0 Then
                    If txtKolic.Text.Trim = "." Then
                        txtKolic.Text = ""

                    Else
                        txtKolic.Text = Konv.TxtVoDec(txtKolic.Text).ToString
                    End If
                    'da ne vnese dupla tocka 
                    e.Handled = True
                    CistoNapred()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' A "#" becomes "." as the decimal point. The caret is then put back at the end, because
    ''' assigning Text resets the selection.
    ''' </summary>
    Private Sub txtKolic_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKolic.TextChanged
        If txtKolic.Text.Length > 0 Then
            Dim strTxt As String = txtKolic.Text
            strTxt = strTxt.Replace("#", ".")
            txtKolic.Text = strTxt

            txtKolic.Select(txtKolic.Text.Length, 0)
        End If
    End Sub

    ''' <summary>
    ''' Keeps Pakuv in line with Kolic when the code box has an item with ImaKomerc above 0.
    ''' Example: Kolic 24 and ImaKomerc 12 give Pakuv 2.
    ''' </summary>
    Private Sub txtKolic_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKolic.Validated

        Dim SifArt As String = txtBrzArt.Text.Trim
        If SifArt = "" Then
            Exit Sub
        End If

        If txtBrzArt.ImaKomerc > 0 Then
            Dim BrPakuv As Decimal = Konv.TxtVoDec(txtKolic.Text) / txtBrzArt.ImaKomerc
            txtPakuv.Text = BrPakuv.ToString
        End If
    End Sub

    Private Sub txtPakuv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPakuv.KeyDown
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.F23 OrElse _
            (e.KeyCode = Keys.Down AndAlso DaliPocketPC = "D") Then
            ' When Kolic still needs entry, the key is left unhandled here, so the line is not
            ' saved from Pakuv.
            If Not TrebaDaVlezeVoKolic() Then
                e.Handled = True
                ZapisiIliBrisiStavka(NapredNazad.Napred)
                ResiTekovnaStavka()
            End If
        ElseIf e.KeyCode = Keys.Escape Then
            CistoEscape()

        ElseIf e.KeyCode = Keys.Right Then
            If frmGlavna.LevoDesnoIncr Then
                txtPakuv.Text = (Konv.TxtVoDec(txtPakuv.Text) + 1).ToString
                txtPakuv.SelectAll()
                e.Handled = True
            End If
        ElseIf e.KeyCode = Keys.Left Then
            If frmGlavna.LevoDesnoIncr Then
                Dim Vred As Decimal = Konv.TxtVoDec(txtPakuv.Text)
                If Vred >= 0 Then
                    txtPakuv.Text = (Vred - 1).ToString
                    txtPakuv.SelectAll()
                End If
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub txtPakuv_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPakuv.KeyPress
        'za Pakuv
        If Kopce.EnterEKakoCharUslovno(e.KeyChar) AndAlso Not TrebaDaVlezeVoKolic() Then
            e.Handled = True
            ZapisiIliBrisiStavka(NapredNazad.Napred)
            ResiTekovnaStavka()
        ElseIf e.KeyChar = "." OrElse e.KeyChar = "#" Then
            If txtPakuv.ReadOnly = True Then
                e.Handled = True
                CistoNapred()
            Else
                If txtPakuv.Text.IndexOf(".") >= 0 Then
                    If txtPakuv.Text.Trim = "." Then
                        txtPakuv.Text = ""
                    Else
                        txtPakuv.Text = Konv.TxtVoDec(txtPakuv.Text).ToString
                    End If
                    'da ne vnese dupla tocka 
                    e.Handled = True
                    CistoNapred()
                End If
            End If
        End If
    End Sub

    Private Sub txtPakuv_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPakuv.TextChanged
        If txtPakuv.Text.Length > 0 Then
            Dim strTxt As String = txtPakuv.Text
            strTxt = strTxt.Replace("#", ".")
            txtPakuv.Text = strTxt
            txtPakuv.Select(txtPakuv.Text.Length, 0)
        End If
    End Sub

    ''' <summary>
    ''' Works the other way from Pakuv. Example: Pakuv 2.5 and ImaKomerc 12 give Kolic 30.
    ''' </summary>
    Private Sub txtPakuv_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPakuv.Validated

        Dim SifArt As String = txtBrzArt.Text.Trim
        If SifArt = "" Then
            Exit Sub
        End If

        If txtBrzArt.ImaKomerc > 0 Then
            Dim NovaKolic As Decimal = Konv.TxtVoDec(txtPakuv.Text) * txtBrzArt.ImaKomerc
            txtKolic.Text = NovaKolic.ToString
        End If
    End Sub

    ''' <summary>
    ''' A blank article or a zero quantity deletes the line, and going forward then moves to the
    ''' blank line at the end; otherwise the line is saved and the index moves one step. A negative
    ''' quantity matches neither branch and leaves the index as it is.
    ''' </summary>
    Private Sub ZapisiIliBrisiStavka(ByVal Nasoka As NapredNazad)
        If txtBrzArt.Text.Trim = "" OrElse Konv.TxtVoDec(txtKolic.Text) = 0 Then
            BrisiStavka()
            If Nasoka = NapredNazad.Nazad Then
                bTekovnaStavka -= 1
            Else
                cmdNaKraj_Kliknat()
            End If
        ElseIf txtBrzArt.Text <> "" And Konv.TxtVoDec(txtKolic.Text) > 0 Then
            ' Moving focus off the input box first lets its Validated handler run, so Kolic and
            ' Pakuv agree before ZapisiStavka reads them.
            cmdOdPocetok.Focus()
            Dim ImaArtikl As Boolean = True
            If txtBrzArt.Text.Trim = "" Then ImaArtikl = False
            ZapisiStavka()
            txtBrzArt.Focus()
            If ImaArtikl Then
                If Nasoka = NapredNazad.Napred Then
                    bTekovnaStavka += 1
                Else
                    bTekovnaStavka -= 1
                End If
            End If
        End If

        ' Going back from the first row would give -1, so the index stays at 0.
        If bTekovnaStavka < 0 Then
            bTekovnaStavka = 0
        End If

    End Sub

#End Region


    Private Sub Me_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ' Focus on the panel itself is handed on to txtBrzArt through the timer.
        FokusirajNajprvotoNestoPriVlezVoOvojPanel()
    End Sub

    Private Sub txtBrzArt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBrzArt.KeyPress
        ' A "." in the code box does not go into the text; it asks to leave forward.
        If e.KeyChar = "." Then
            e.Handled = True
            CistoNapred()
        End If
    End Sub

    Private Sub GridPrik_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles bGridPrik.MouseUp
        Dim bHitT As DataGrid.HitTestInfo = bGridPrik.HitTest(e.X, e.Y)
        ' Only a tap on a cell loads its row; taps on headers or empty space are ignored. Picking
        ' a row this way does not save what the boxes currently hold.
        If bHitT.Type = DataGrid.HitTestType.Cell Then
            Dim vRed As Integer = bHitT.Row
            SmestiVoTxt(vRed)
        End If

    End Sub

    Private Sub GridPrik_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles bGridPrik.KeyUp
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.F23 Then
            SmestiVoTxt(bGridPrik.CurrentRowIndex)
        End If
    End Sub

    Private Sub GridPrik_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles bGridPrik.KeyPress
        If Kopce.EnterEKakoCharUslovno(e.KeyChar) Then
            SmestiVoTxt(bGridPrik.CurrentRowIndex)
            e.Handled = True
        End If
    End Sub

    Private Sub SmestiVoTxt(ByVal wRed As Integer)
        ' CurrentRowIndex is -1 when no row is current, so negative rows are ignored.
        If wRed < 0 Then
            Exit Sub
        End If

        bTekovnaStavka = wRed
        ResiTekovnaStavka()
    End Sub

    Private WithEvents bGridPrik As DataGrid

#Region "navigacija kopcinja"
    ''' <summary>
    ''' Reloads the lines stored for a header. The rows are replaced only when at least one stored
    ''' line comes back, and a missing result table leaves the rows untouched.
    ''' </summary>
    Public Sub NapolniPolinja(ByVal KojPopis As BazaPopisCE.PopisPolinja)
        Dim VratenaTab As New DataSet
        BazaPopListiCE.ZemiStr(True, KojPopis.Sifra_Oe.ToString, KojPopis.Broj_Lista.ToString, Nothing, VratenaTab)

        Dim wTabPolinja As DataTable = VratenaTab.Tables(BazaPopListiCE.ImeTabelaVoDataSet)
        If wTabPolinja Is Nothing Then
            Exit Sub
        End If

        Dim bBrRedovi As Integer = wTabPolinja.Rows.Count
        If bBrRedovi > 0 Then

            Dim newRow As DataRow
            Dim tmpRow As DataRow

            Dim i As Integer
            tblArtStav.Rows.Clear()
            For i = 0 To bBrRedovi - 1
                tmpRow = wTabPolinja.Rows(i)

                newRow = tblArtStav.NewRow()
                Dim Vred As Object = tmpRow.Item("Sifra_Art")
                Dim VredStr As String = Vred.ToString
                With newRow
                    .Item("Sifra_Art") = Vred
                    .Item("ImeArt") = Konv.ObjVoStr(tmpRow.Item("ImeArt"))

                    ' Kolic and Pakuv are formatted to at most three and two decimals before going
                    ' into the Decimal columns.
                    .Item("Kolic") = Format(Konv.ObjVoDec(tmpRow.Item("Kolic").ToString), "0.###")
                    .Item("Pakuv") = Format(Konv.ObjVoDec(tmpRow.Item("Pakuv").ToString), "0.##")
                    .Item("Rbr") = Konv.ObjVoInt(tmpRow.Item("Rbr").ToString)
                End With

                tblArtStav.Rows.Add(newRow)
            Next

            'direktno ja setujarti kelijata vo txtBrzArt
            bTekovnaStavka = bBrRedovi
            ResiTekovnaStavka()
        End If

    End Sub

    Private Sub cmdOdPocetok_Kliknat() Handles cmdOdPocetok.Kliknat
        SmestiVoTxt(0)

    End Sub

    ''' <summary>
    ''' Goes to the blank row at the end. Example: with 4 rows and the last one blank, index 3 is
    ''' chosen; with 4 filled rows, index 4 is chosen and ResiTekovnaStavka appends a row. An empty
    ''' table is left alone.
    ''' </summary>
    Private Sub cmdNaKraj_Kliknat() Handles cmdNaKraj.Kliknat
        Dim vkupBrRedovi As Integer = tblArtStav.Rows.Count


        If vkupBrRedovi > 0 Then
            Dim zadnSifra As String = tblArtStav.Rows(vkupBrRedovi - 1).Item("Sifra_Art").ToString
            If zadnSifra.Trim = "" AndAlso vkupBrRedovi > 0 Then
                vkupBrRedovi -= 1
            End If

            SmestiVoTxt(vkupBrRedovi)
        End If
    End Sub

    Private Sub cmdNazad_Kliknat() Handles cmdNazad.Kliknat
        CistoEscape()
    End Sub

    Private Sub CistoEscape()
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Nazad)
    End Sub

    Private Sub cmdForward_Kliknat() Handles cmdForward.Kliknat
        CistoNapred()

    End Sub

    ''' <summary>
    ''' The final ResiTekovnaStavka covers a delete that emptied the table, where cmdNaKraj_Kliknat
    ''' does nothing; it then adds a fresh blank row.
    ''' </summary>
    Private Sub cmdBrisiStav_Kliknat() Handles cmdBrisiStav.Kliknat
        BrisiStavka()
        cmdNaKraj_Kliknat()
        ResiTekovnaStavka()
    End Sub

    Private Sub CistoNapred()
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Napred)
    End Sub


#End Region

    ''' <summary>
    ''' Besides locking the boxes, read-only mode makes a "." in Kolic or Pakuv leave forward at
    ''' once.
    ''' </summary>
    Public Sub SiteReadOnly(ByVal DaliReadOnly As Boolean)
        txtBrzArt.ReadOnly = DaliReadOnly
        txtKolic.ReadOnly = DaliReadOnly
        txtPakuv.ReadOnly = DaliReadOnly
        cmdBrisiStav.Enabled = Not DaliReadOnly
    End Sub


    Public Sub ProcitanKodArt(ByVal BarKodot As String)
        txtBrzArt.ProcitanKod(BarKodot)
    End Sub


    ''' <summary>
    ''' Counts only rows with a non-blank code, so the blank row kept at the end does not make the
    ''' document look filled.
    ''' </summary>
    Public Function ImaStavki() As Boolean
        If tblArtStav Is Nothing Then
            Return False
        End If

        Dim vkupRedovi As Integer = tblArtStav.Rows.Count

        For i As Integer = 0 To vkupRedovi - 1
            Dim tmpArt As String = Konv.ObjVoStr(tblArtStav.Rows(i).Item("Sifra_Art"))

            If tmpArt.Trim <> "" Then
                Return True
            End If
        Next

        Return False

    End Function

    Private bFokusPrvataKelija As Boolean

    Public Sub FokusPrv()
        FokusirajNajprvotoNestoPriVlezVoOvojPanel()
        ResiTekovnaStavka()
    End Sub

    ''' <summary>
    ''' The flag is only stored; the timer tick focuses txtBrzArt in either case.
    ''' </summary>
    Private Sub FokusirajNajprvotoNestoPriVlezVoOvojPanel(Optional ByVal FokusPrvataKelija As Boolean = True)
        bFokusPrvataKelija = FokusPrvataKelija
        InicTimerFokusPrv()
    End Sub

    Private WithEvents bTimer As Timer
    Private bBlokNazadenFokus As Boolean = False

    Public Sub InicTimerFokusPrv()
        If bBlokNazadenFokus Then
            Exit Sub
        End If

        ' Because bTimer is declared WithEvents, assigning a new Timer attaches bTimer_Tick to it.
        ' Focus then moves 200 ms later instead of at once.
        bTimer = New Timer

        bTimer.Interval = 200
        bTimer.Enabled = True
    End Sub

    Private Sub bTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles bTimer.Tick
        ' Disabling the timer on its first tick makes each InicTimerFokusPrv call move focus once.
        bTimer.Enabled = False
        CistoPrvaKontrola()
    End Sub

    Private Sub CistoPrvaKontrola()
        txtBrzArt.Focus()

    End Sub

    ''' <summary>
    ''' A quantity from a barcode goes to Pakuv when Pakuv is entered, otherwise to Kolic when Kolic
    ''' needs entry.
    ''' </summary>
    Private Sub txtBrzArt_OdPrivatenBarKod(ByVal Kolic As String) Handles txtBrzArt.OdPrivatenBarKod
        If TrebaDaVlezeVoPakuv() Then
            txtPakuv.Text = Kolic
            txtPakuv.SelectAll()
        ElseIf TrebaDaVlezeVoKolic() Then
            txtKolic.Text = Kolic
            txtKolic.SelectAll()
        End If
    End Sub

    Private Sub txtBrzArt_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBrzArt.Validated
        Dim BarKodot As String
        ' Only text that ProveriIscistiBarKodTextBox accepts is looked up again with its cleaned
        ' form. If that lookup fails, the code and its description are cleared.
        If IfcBarKodUnv.ProveriIscistiBarKodTextBox(txtBrzArt.Text, BarKodot) Then
            ' The item it finds is not loaded yet: the last item's pack size must not place its quantity.
            txtBrzArt.ImaKomerc = 0
            If Not txtBrzArt.ProcitanKod(BarKodot) Then     'pominuvame  bara kod shop
                txtBrzArt.Text = ""
                txtBrzArt.OpisPole = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaving the panel saves or deletes the current line as a forward move and reloads the boxes.
    ''' It returns Nothing, so no next control is named.
    ''' </summary>
    Public Overrides Function IzlezOdKontrola(ByVal OdKontrol As System.Windows.Forms.Control) As System.Windows.Forms.Control
        ZapisiIliBrisiStavka(NapredNazad.Napred)
        ResiTekovnaStavka()
        Return Nothing
    End Function

    ''' <summary>
    ''' In "D" mode Pakuv is entered only for items with a pack size other than 0 or 1. Example:
    ''' ImaKomerc 12 gives True and ImaKomerc 1 gives False.
    ''' </summary>
    Private Function TrebaDaVlezeVoPakuv() As Boolean
        If bDaliPakuv = "N" Then
            Return False
        ElseIf bDaliPakuv = "P" Then
            Return True
        Else
            If txtBrzArt.ImaKomerc <> 0 AndAlso txtBrzArt.ImaKomerc <> 1 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function


    ''' <summary>
    ''' Kolic can be skipped only when Pakuv is a whole number of at least 1, since Validated then
    ''' derives Kolic. Example with ImaKomerc 12: Pakuv 2 gives False, while 2.5 or 0.5 gives True.
    ''' "N" mode or ImaKomerc 0 or 1 always gives True.
    ''' </summary>
    Private Function TrebaDaVlezeVoKolic() As Boolean
        If bDaliPakuv = "N" Then
            Return True
        ElseIf txtBrzArt.ImaKomerc = 0 OrElse txtBrzArt.ImaKomerc = 1 Then
            'ako nema komerc na nivo na artikl. primer koga ima dosta polinja
            Return True
        Else
            Dim BrPakuv As Decimal = Konv.TxtVoDec(txtPakuv.Text)
            If BrPakuv < 1 Then             '0,5
                Return True
            ElseIf BrPakuv <> Decimal.Floor(BrPakuv) Then   '5,5
                Return True
            Else    '2,00
                Return False
            End If
        End If
    End Function
End Class
