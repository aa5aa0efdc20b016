' Shows a set of return candidate rows in an editable grid and reports whether the user confirmed
' or cancelled. The constructor keeps the passed table, colours the panel, builds a twelve-column
' in-memory table bound to the grid, and copies every candidate row into it. Each button updates
' the grid data, stores a status and raises BaraIzlez. The owner then reads IzlStatus, ImaStavki
' and TabelaPovrat. ImaStavki is only recalculated by the confirm button, so it is meaningful only
' after that event.
Option Strict On
Option Explicit On 

Imports System.Data.SqlClient

Imports System.Drawing

Imports IxroVex.Barcode
Imports Symbol.Barcode

Imports WMobSerPec.ReadScan

Public Class pnlDokPovrat

    Private bIzlezenStatus As frmGlavna.IzlezniStatusi

    Private bVoForma As frmDokPovrat

    Public Sub New(ByVal VoForma As frmDokPovrat, ByVal tblKandPovrat As DataTable)

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        bVoForma = VoForma

        ' The source table must be stored before DrugoInic runs, because InicGrid loads the grid
        ' from it straight away.
        tblVLGridDir = tblKandPovrat

        DrugoInic()

    End Sub

    Private Sub DrugoInic()

        PostaviBojaRGB(251, 210, 251)

        InicGrid()

        ' The buttons sit at y 220, just below the grid, which is 200 pixels tall.
        cmdNazad = New OpstButtonLok(Me, 50, 220, 90, 33, "k-otkazi")
        cmdNapred = New OpstButtonLok(Me, 140, 220, 90, 33, "k-potvrdi")

        cmdNazad.BackColor = Color.FromArgb(255, 106, 181)
        cmdNapred.BackColor = Color.FromArgb(255, 106, 181)

    End Sub

    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            IzlStatus = bIzlezenStatus
        End Get
    End Property

    Private Sub pnl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus

        RealenFokus()

    End Sub

    Public Sub FokusPrv()
        RealenFokus()
    End Sub

    ''' <summary>
    ''' Whenever the panel itself gets focus, focus is passed to the grid, so keyboard or scanner
    ''' input reaches the grid.
    ''' </summary>
    Private Sub RealenFokus()
        bGridDir.Focus()
    End Sub

#Region "Grid Direktno"

    Private WithEvents bGridDir As NasEditGridMob

    Private dsGridDir As DataSet
    Private tblGridDir As DataTable
    Private tblVLGridDir As DataTable

    Public lblOpis As OpstLbl

    ''' <summary>
    ''' Stays False until the confirm button recalculates it.
    ''' </summary>
    Dim bImaStavki As Boolean = False

    Private Sub InicGrid()

        Dim tblCol As DataColumn

        bGridDir = New NasEditGridMob(Nothing, Nothing, Nothing)

        With Me.bGridDir

            .Location = New Point(0, 0)
            .Size = New Size(230, 200)

            .RowHeadersVisible = False

            .Visible = True

        End With

        dsGridDir = New DataSet

        ' The table name must match the style's MappingName "VnesVoTab" in DefinirajGridDir, or
        ' the column styles will not apply to this table.
        tblGridDir = dsGridDir.Tables.Add("VnesVoTab")

        tblCol = New DataColumn("Br", Type.GetType("System.Int16"))
        tblGridDir.Columns.Add(tblCol)

        tblCol = New DataColumn("Nom", Type.GetType("System.String"))
        tblGridDir.Columns.Add(tblCol)

        tblCol = New DataColumn("Sifra_Art", Type.GetType("System.String"))
        tblGridDir.Columns.Add(tblCol)

        tblCol = New DataColumn("ImeArt", Type.GetType("System.String"))
        tblGridDir.Columns.Add(tblCol)

        tblCol = New DataColumn("EdMera", Type.GetType("System.String"))
        tblGridDir.Columns.Add(tblCol)

        tblCol = New DataColumn("Kolic", Type.GetType("System.Decimal"))
        tblGridDir.Columns.Add(tblCol)

        tblCol = New DataColumn("ImaKomerc", Type.GetType("System.Int32"))
        tblGridDir.Columns.Add(tblCol)

        tblCol = New DataColumn("Uces", Type.GetType("System.Decimal"))
        tblGridDir.Columns.Add(tblCol)

        tblCol = New DataColumn("DokCena", Type.GetType("System.Decimal"))
        tblGridDir.Columns.Add(tblCol)

        tblCol = New DataColumn("MagCena", Type.GetType("System.Decimal"))
        tblGridDir.Columns.Add(tblCol)

        tblCol = New DataColumn("ProcOsn", Type.GetType("System.Decimal"))
        tblGridDir.Columns.Add(tblCol)

        tblCol = New DataColumn("Sifra_Tar", Type.GetType("System.String"))
        tblGridDir.Columns.Add(tblCol)

        DefinirajGridDir()

        VcitajOdBazaGridDirVoEdenUdar()

        ' The row count is taken once, after the initial load.
        bGridDir.BrojNaRedici = tblGridDir.Rows.Count

        Me.Controls.Add(bGridDir)

        bGridDir.BringToFront()

    End Sub

    Private Sub DefinirajGridDir()

        Dim newStyle As New DataGridTableStyle

        newStyle.MappingName = "VnesVoTab"

        UnvGrid.DodajStilKolona("Br", "k-rbr", 10, newStyle)

        UnvGrid.DodajStilKolona("Nom", "k-barkod", 10, newStyle)

        UnvGrid.DodajStilKolona("Sifra_Art", "k-sifra", 50, newStyle)
        UnvGrid.DodajStilKolona("ImeArt", "k-ime", 100, newStyle)
        UnvGrid.DodajStilKolona("EdMera", "k-edm", 15, newStyle)
        UnvGrid.DodajStilKolona("Kolic", "k-krt-kolic", 45, newStyle)

        UnvGrid.DodajStilKolona("ImaKomerc", "k-p", 20, newStyle)

        UnvGrid.DodajStilKolona("Uces", "k-rabat", 10, newStyle)
        UnvGrid.DodajStilKolona("DokCena", "k-nab-cena", 27, newStyle)
        UnvGrid.DodajStilKolona("MagCena", "k-prod-cena", 27, newStyle)
        UnvGrid.DodajStilKolona("ProcOsn", "k-proc-ddv", 27, newStyle)
        UnvGrid.DodajStilKolona("Sifra_Tar", "k-tar", 27, newStyle)

        With Me.bGridDir
            ' Only column index 5 is marked editable. Counting the styles from zero, that is
            ' Kolic, so the quantity is the only value the user can change.
            .EditabilniKoloni = New Integer() {5}
            .TableStyles.Add(newStyle)
            .DataSource = tblGridDir
        End With

    End Sub

    Public Sub VcitajOdBazaGridDirVoEdenUdar()

        ' The table is emptied and the removal committed first, so a reload starts from zero rows
        ' and carries no pending changes.
        tblGridDir.Clear()
        tblGridDir.AcceptChanges()

        Dim I As Integer
        Dim tblRowDB As DataRow
        Dim tblRowGrid As DataRow

        For I = 0 To tblVLGridDir.Rows.Count - 1

            tblRowDB = tblVLGridDir.Rows(I)

            tblRowGrid = tblGridDir.NewRow()

            With tblRowGrid
                ' Rows are numbered from 1, so the first source row gets Br = 1. ImeArt and EdMera
                ' are lower-cased for display, while the other values are converted through Konv
                ' without other changes.
                .Item("Br") = I + 1

                .Item("Nom") = Konv.ObjVoStr(tblRowDB.Item("Nom"))

                .Item("Sifra_Art") = Konv.ObjVoStr(tblRowDB.Item("Sifra_Art"))
                .Item("ImeArt") = Konv.ObjVoStr(tblRowDB.Item("ImeArt")).ToLower
                .Item("EdMera") = Konv.ObjVoStr(tblRowDB.Item("EdMera")).ToLower
                .Item("Kolic") = Konv.ObjVoDec(tblRowDB.Item("Kolic"))

                .Item("ImaKomerc") = Konv.ObjVoInt(tblRowDB.Item("ImaKomerc"))

                .Item("Uces") = Konv.ObjVoDec(tblRowDB.Item("Uces"))
                .Item("DokCena") = Konv.ObjVoDec(tblRowDB.Item("DokCena"))
                .Item("MagCena") = Konv.ObjVoDec(tblRowDB.Item("MagCena"))
                .Item("ProcOsn") = Konv.ObjVoDec(tblRowDB.Item("ProcOsn"))

                .Item("Sifra_Tar") = Konv.ObjVoStr(tblRowDB.Item("Sifra_Tar"))

            End With

            tblGridDir.Rows.Add(tblRowGrid)

        Next

        ' Committing after the load marks every loaded row as unchanged. Any later modified state
        ' then comes from the user's edits.
        tblGridDir.AcceptChanges()

    End Sub

#End Region

    Public Sub StaviOpis(ByVal wKodOpis As String)

        lblOpis.Text = ResNasi.UslDaj(wKodOpis)

    End Sub

    Private WithEvents cmdNazad As OpstButtonLok
    Private WithEvents cmdNapred As OpstButtonLok

    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)

    ''' <summary>
    ''' Cancelling empties the grid before raising the event, so TabelaPovrat holds no rows when the
    ''' owner handles the Nazad status.
    ''' </summary>
    Private Sub cmdNazad_Kliknat() Handles cmdNazad.Kliknat

        tblGridDir.Clear()
        tblGridDir.AcceptChanges()

        bIzlezenStatus = frmGlavna.IzlezniStatusi.Nazad
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Nazad)

    End Sub

    ''' <summary>
    ''' ImaStavki is recalculated before the event is raised, so a handler reading ImaStavki sees
    ''' the quantities as they are at the moment of confirmation.
    ''' </summary>
    Private Sub cmdNapred_Kliknat() Handles cmdNapred.Kliknat

        ImaStavkiGridDir()

        bIzlezenStatus = frmGlavna.IzlezniStatusi.Potvrda
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Potvrda)

    End Sub

    ''' <summary>
    ''' Clears the rows without reloading them. VcitajOdBazaGridDirVoEdenUdar refills them from the
    ''' table passed to the constructor.
    ''' </summary>
    Public Sub OdPocetok()

        tblGridDir.Clear()
        tblGridDir.AcceptChanges()

    End Sub

    ''' <summary>
    ''' Sets bImaStavki to True if at least one row has a nonzero Kolic. For example, quantities 0,
    ''' 0 and 3 give True, while all zeros or an empty table give False. A negative quantity also
    ''' counts as nonzero.
    ''' </summary>
    Private Sub ImaStavkiGridDir()

        Dim tblRowGrid As DataRow
        Dim I As Integer
        Dim decKol As Decimal

        If Not tblGridDir Is Nothing Then

            bImaStavki = False

            For I = 0 To tblGridDir.Rows.Count - 1

                tblRowGrid = tblGridDir.Rows(I)

                decKol = Konv.ObjVoDec(tblRowGrid.Item("Kolic"))

                If decKol <> 0 Then
                    bImaStavki = True
                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Returns the grid's own bound table, including the user's edits, rather than a separate copy
    ''' built here.
    ''' </summary>
    Public ReadOnly Property TabelaPovrat() As DataTable
        Get
            Return tblGridDir
        End Get
    End Property

    Public ReadOnly Property ImaStavki() As Boolean
        Get
            Return bImaStavki
        End Get
    End Property

End Class
