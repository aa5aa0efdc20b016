' Reads and writes the eKatart article table of a SQL Server Compact database through the shared
' connection cn. Rows are loaded either into ArtPolinja values via DodeliPolinja or into a DataSet
' table named by ImeTabelaVoDataSet. Frequently run statements are built once, prepared and kept
' in shared command fields by the Podgotvi helpers, then reused with new parameter values on each
' call. CmdInicSite drops those commands so the next call rebuilds them. Errors are caught and
' shown in message boxes, and callers learn of failure only through a False or -1 result, never
' through an exception.
Imports System.Data.SqlServerCe

Public Class BazaKatartCE

    ''' <summary>
    ''' One eKatart row in memory. DodeliPolinja fills the fields from Sifra_Art through Reden_Broj.
    ''' ZacuvajKatart and IzmeniKatart write the fields from Sifra_Art through Rabat_Dali back to
    ''' the table.
    ''' </summary>
    Public Structure ArtPolinja
        Public Sifra_Art As String
        Public ImeArt As String
        Public EdMera As String
        Public Nom As String
        Public Cena As Decimal
        Public Sostojba As Decimal
        Public ProcOsn As Decimal
        Public SodrziEd As Decimal
        Public ImaKomerc As Integer
        Public Tezina As Single
        Public ProcAlk As Decimal
        Public MalCena As Decimal
        Public GotCena As Decimal
        Public Sifra_Amb As String
        Public KolkuDrg As Decimal
        Public Rabat_Dali As String

        ''' <summary>
        ''' Position of the article in the ordered list read by ZemiLista. It is set by
        ''' VnesiRbrLista, and a value of 0 or less keeps the article out of that list. It is loaded
        ''' by DodeliPolinja but is not written by ZacuvajKatart or IzmeniKatart.
        ''' </summary>
        Public Reden_Broj As Integer

        'Koristi se za Dodatok za dogovor. Vo tabelata eDogovorBroj se cuvaat dogovorenite zalihi pri pojava i se trasna vo eKatart pri snimanje na otpremnicata
        Public SpecOzn As String
        ''' <summary>
        ''' Paketi, BrTrg and AltKolic, like SpecOzn, are neither read nor written anywhere in this
        ''' class, so they keep whatever value the caller gives them.
        ''' </summary>
        Public Paketi As String
        Public BrTrg As String
        Public AltKolic As Decimal

    End Structure

    ''' <summary>
    ''' Lazily built commands, shared by every caller. Each one is created by its Podgotvi helper on
    ''' first use and then reused, so only its parameter values change between calls.
    ''' </summary>
    Public Shared cmdZemiStrEden As SqlCeCommand = Nothing
    Public Shared cmdZacuvajKatart As SqlCeCommand = Nothing
    Public Shared cmdIzmeniKatart As SqlCeCommand = Nothing
    Public Shared cmdAzurirajZaliha As SqlCeCommand = Nothing
    Public Shared cmdVnesiZaliha As SqlCeCommand = Nothing
    Public Shared cmdVnesiZalihaICena As SqlCeCommand = Nothing
    Public Shared cmdVnesiRbrLista As SqlCeCommand = Nothing

    ''' <summary>
    ''' Name of the DataTable that every Fill in this class writes into. Fill adds rows to an
    ''' existing table of that name, so callers that want only fresh results must clear it first.
    ''' </summary>
    Public Shared ImeTabelaVoDataSet As String = "eKatart"

    ''' <summary>
    ''' Disposes each cached command and sets its field to Nothing. The Podgotvi helpers only build
    ''' a command when its field is Nothing, so after this call the next use rebuilds and
    ''' re-prepares each one against the current cn.
    ''' </summary>
    Public Shared Sub CmdInicSite()
        If cmdZemiStrEden IsNot Nothing Then cmdZemiStrEden.Dispose()
        cmdZemiStrEden = Nothing
        If cmdZacuvajKatart IsNot Nothing Then cmdZacuvajKatart.Dispose()
        cmdZacuvajKatart = Nothing
        If cmdIzmeniKatart IsNot Nothing Then cmdIzmeniKatart.Dispose()
        cmdIzmeniKatart = Nothing
        If cmdAzurirajZaliha IsNot Nothing Then cmdAzurirajZaliha.Dispose()
        cmdAzurirajZaliha = Nothing
        If cmdVnesiZaliha IsNot Nothing Then cmdVnesiZaliha.Dispose()
        cmdVnesiZaliha = Nothing
        If cmdVnesiZalihaICena IsNot Nothing Then cmdVnesiZalihaICena.Dispose()
        cmdVnesiZalihaICena = Nothing
        If cmdVnesiRbrLista IsNot Nothing Then cmdVnesiRbrLista.Dispose()
        cmdVnesiRbrLista = Nothing
    End Sub

    ''' <summary>
    ''' Builds the single-row lookup by article code once. The early exit means repeated calls to
    ''' ZemiStr reuse the same prepared command.
    ''' </summary>
    Private Shared Sub PodgotviZemiStrEden()

        If Not (cmdZemiStrEden Is Nothing) Then
            Exit Sub
        End If

        cmdZemiStrEden = New SqlCeCommand()

        Try


            With cmdZemiStrEden

                .Connection = cn
                .CommandType = CommandType.Text

                .CommandText = "Select * From eKatart Where Sifra_Art=?"

                .Parameters.Clear()

                .Parameters.Add(New SqlCeParameter("Sifra_Art", SqlDbType.NVarChar))
                ' The parameter is positional, so it binds to the single ? in the text. Its size
                ' caps the code at 20 characters.
                .Parameters(0).Size = 20


                .Prepare()
            End With

        Catch ExceptionSqlCe As SqlCeException
            UnvCE.PrikaziCEGreska(ExceptionSqlCe)
        Catch ex As Exception
            MessageBox.Show(ex.GetBaseException().ToString + " " + ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Looks up one article by exact code and fills ArtSite through DodeliPolinja. It returns False
    ''' both when no row matches and when an error is shown, so a False result does not tell the
    ''' caller which case happened. When nothing matches, ArtSite keeps the values it had before the
    ''' call.
    ''' </summary>
    Public Shared Function ZemiStr(ByVal SifArt As String, ByRef ArtSite As ArtPolinja) As Boolean
        Dim RezultZemi As Boolean = False
        Dim SqlRead As SqlCeDataReader

        PodgotviZemiStrEden()

        Try
            With cmdZemiStrEden

                .Parameters(0).Value = SifArt
                ' SingleRow tells the provider that only the first row is needed. Because the
                ' query filters on one code, that is the match.
                SqlRead = cmdZemiStrEden.ExecuteReader(CommandBehavior.SingleRow)

                If Not (SqlRead.Read) Then

                    RezultZemi = False

                Else
                    DodeliPolinja(ArtSite, SqlRead)
                    RezultZemi = True
                End If

                SqlRead.Close()
            End With
        Catch ExceptionSqlCe As SqlCeException
            UnvCE.PrikaziCEGreska(ExceptionSqlCe)

        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try

        ZemiStr = RezultZemi
    End Function
    ''' <summary>
    ''' Name search whose results go into VoDataSet as full rows. The count in the result is always
    ''' -1 on this path, because only the reader path counts rows.
    ''' </summary>
    Public Shared Function ZemiStr(ByVal ImeArtPoc As String, ByVal OdPocetok As Boolean, ByVal MaxZapisi As Integer, ByVal VoDataSet As DataSet) As Integer

        Dim ArtSiteNiza() As ArtPolinja = Nothing

        Return ZemiStr(True, ImeArtPoc, OdPocetok, MaxZapisi, ArtSiteNiza, VoDataSet, False)


    End Function
    ''' <summary>
    ''' Name search whose results go into an array. The result is the last index used, not the row
    ''' count: three matches return 2, and no match returns -1, the same value as an error.
    ''' </summary>
    Public Shared Function ZemiStr(ByVal ImeArtPoc As String, ByVal OdPocetok As Boolean, ByVal MaxZapisi As Integer, ByRef ArtSiteNiza() As ArtPolinja) As Integer

        Return ZemiStr(False, ImeArtPoc, OdPocetok, MaxZapisi, ArtSiteNiza, Nothing, False)


    End Function
    ''' <summary>
    ''' Same as the DataSet overload, but Skrateno can ask for the five-column short form. This is
    ''' the only public route that passes Skrateno, and it always uses the DataSet path. Because of
    ''' that, DodeliPolinja only ever reads full rows.
    ''' </summary>
    Public Shared Function ZemiStr(ByVal ImeArtPoc As String, ByVal OdPocetok As Boolean, ByVal MaxZapisi As Integer, ByVal VoDataSet As DataSet, ByVal Skrateno As Boolean) As Integer

        Dim ArtSiteNiza() As ArtPolinja = Nothing

        Return ZemiStr(True, ImeArtPoc, OdPocetok, MaxZapisi, ArtSiteNiza, VoDataSet, Skrateno)


    End Function
    ''' <summary>
    ''' Shared worker for the name searches. It builds a LIKE pattern from ImeArtPoc and adds a
    ''' second pattern when UnvBazi.AdjNasiBukvi_Z_S_C returns True. Matches are sorted by ImeArt
    ''' and then either filled into VoDataSet or appended one by one to ArtSiteNiza.
    ''' </summary>
    Private Shared Function ZemiStr(ByVal VratiVoDataSet As Boolean, ByVal ImeArtPoc As String, ByVal OdPocetok As Boolean, ByVal MaxZapisi As Integer _
                            , ByRef ArtSiteNiza() As ArtPolinja, ByRef VoDataSet As DataSet, ByVal Skrateno As Boolean) As Integer

        Dim RezultBrojZapisi As Integer = -1

        ' A new command is built on every call because the SQL text changes with ImaAdjust and
        ' Skrateno. It is disposed before the function returns.
        Dim cmdZemiStr As SqlCeCommand = New SqlCeCommand()
        Dim ImeArtAdjust As String = Nothing
        Dim ImeArtZaSQL As String
        Dim ImaAdjust As Boolean = False
        Dim sparAdapt As SqlCeDataAdapter
        Dim SqlRead As SqlCeDataReader


        Try
            With cmdZemiStr

                .Connection = cn
                .CommandType = CommandType.Text


                ' OdPocetok chooses between a prefix match and a substring match. For example,
                ' "mle" becomes "mle%" when OdPocetok is True and "%mle%" when it is False.
                If OdPocetok Then
                    ImeArtZaSQL = ImeArtPoc + "%"
                Else
                    ImeArtZaSQL = "%" + ImeArtPoc + "%"
                End If

                ' When the helper reports an adjusted form in ImeArtAdjust, that form gets the
                ' same wildcards. The query then matches names against either pattern with OR.
                If (UnvBazi.AdjNasiBukvi_Z_S_C(ImeArtPoc, ImeArtAdjust)) Then
                    ImaAdjust = True
                    If OdPocetok Then
                        ImeArtAdjust = ImeArtAdjust + "%"
                    Else
                        ImeArtAdjust = "%" + ImeArtAdjust + "%"
                    End If

                    If Skrateno Then
                        ' The short form returns only Sifra_Art, a lower-case copy of ImeArt named
                        ' ImeArtMali, Cena, Sostojba, and Sifra_Art a second time under the name
                        ' Sifra_Art_Mali. Code that reads this DataTable must use those column
                        ' names.
                        .CommandText = "Select Sifra_Art, lower(ImeArt) as ImeArtMali, Cena, Sostojba, Sifra_Art as Sifra_Art_Mali From eKatart Where Imeart like ? or Imeart like ? order by ImeArt"
                    Else
                        .CommandText = "Select * From eKatart Where Imeart like ? or Imeart like ? order by ImeArt"
                    End If

                ElseIf Skrateno Then
                    .CommandText = "Select Sifra_Art, lower(ImeArt) as ImeArtMali, Cena, Sostojba, Sifra_Art as Sifra_Art_Mali From eKatart Where Imeart like ? order by ImeArt"
                Else
                    .CommandText = "Select * From eKatart Where Imeart like ? order by ImeArt"
                End If

                .Parameters.Clear()

                ' Parameters bind to the ? marks by position. The original pattern must be added
                ' first and the adjusted one second, matching their order in the WHERE clause.
                .Parameters.Add("ImeArt", ImeArtZaSQL)
                If ImaAdjust Then
                    .Parameters.Add("ImeArtAdj", ImeArtAdjust)
                End If
            End With
            With cmdZemiStr

                If VratiVoDataSet Then
                    sparAdapt = New SqlCeDataAdapter()
                    sparAdapt.SelectCommand = cmdZemiStr

                    ' The rows go into the table named by ImeTabelaVoDataSet, and RezultBrojZapisi
                    ' stays -1.
                    sparAdapt.Fill(VoDataSet, ImeTabelaVoDataSet)

                Else

                    SqlRead = cmdZemiStr.ExecuteReader()

                    ' The counter starts at -1 so the first row lands at index 0. ReDim Preserve
                    ' grows the array by one slot for each row while keeping the rows already
                    ' read.
                    RezultBrojZapisi = -1
                    Do While SqlRead.Read

                        RezultBrojZapisi += 1
                        ReDim Preserve ArtSiteNiza(RezultBrojZapisi)
                        DodeliPolinja(ArtSiteNiza(RezultBrojZapisi), SqlRead)

                    Loop

                    SqlRead.Close()
                End If

            End With

        Catch ExceptionSqlCe As SqlCeException
            ' Either kind of exception resets the result to -1, so a partly read array still
            ' reports failure.
            RezultBrojZapisi = -1

            UnvCE.PrikaziCEGreska(ExceptionSqlCe)

        Catch ex As Exception

            RezultBrojZapisi = -1

            MessageBox.Show(ex.Message)

        End Try

        cmdZemiStr.Dispose()

        ZemiStr = RezultBrojZapisi


    End Function

    ''' <summary>
    ''' Reads the articles that have a positive Reden_Broj, in list order. It uses the same
    ''' DataSet-or-array choice and the same last-index result as the name search, so with no listed
    ''' articles the result is -1. In the DataSet path the result is always -1.
    ''' </summary>
    Public Shared Function ZemiLista(ByVal VratiVoDataSet As Boolean, ByRef ArtSiteNiza() As ArtPolinja, ByRef VoDataSet As DataSet) As Integer

        Dim RezultBrojZapisi As Integer = -1

        Dim cmdZemiLista As SqlCeCommand = New SqlCeCommand()
        Dim sparAdapt As SqlCeDataAdapter
        Dim SqlRead As SqlCeDataReader


        Try
            With cmdZemiLista

                .Connection = cn
                .CommandType = CommandType.Text

                .CommandText = "Select * From eKatart Where Reden_broj>0 Order by Reden_broj"

                .Parameters.Clear()
            End With
            With cmdZemiLista

                If VratiVoDataSet Then
                    sparAdapt = New SqlCeDataAdapter()
                    sparAdapt.SelectCommand = cmdZemiLista

                    sparAdapt.Fill(VoDataSet, ImeTabelaVoDataSet)

                Else

                    SqlRead = cmdZemiLista.ExecuteReader()

                    RezultBrojZapisi = -1
                    Do While SqlRead.Read

                        RezultBrojZapisi += 1
                        ReDim Preserve ArtSiteNiza(RezultBrojZapisi)
                        DodeliPolinja(ArtSiteNiza(RezultBrojZapisi), SqlRead)

                    Loop

                    SqlRead.Close()
                End If

            End With

        Catch ExceptionSqlCe As SqlCeException
            RezultBrojZapisi = -1

            UnvCE.PrikaziCEGreska(ExceptionSqlCe)

        Catch ex As Exception

            RezultBrojZapisi = -1

            MessageBox.Show(ex.Message)

        End Try

        cmdZemiLista.Dispose()

        ZemiLista = RezultBrojZapisi


    End Function

    ''' <summary>
    ''' Deletes every row of eKatart in one statement. It returns True only when that statement
    ''' completes. The command is disposed whether or not the delete succeeded.
    ''' </summary>
    Public Shared Function BrisiSiteZapisi() As Boolean

        Dim RezultOP As Boolean = False
        Dim cmdBrisiSiteZapisi As SqlCeCommand

        cmdBrisiSiteZapisi = New SqlCeCommand()


        With cmdBrisiSiteZapisi

            .Connection = cn
            .CommandType = CommandType.Text

            .CommandText = "DELETE FROM eKatart"

            .Parameters.Clear()

            Try

                .ExecuteNonQuery()

                RezultOP = True

            Catch ExceptionSqlCe As SqlCeException
                UnvCE.PrikaziCEGreska(ExceptionSqlCe)
            Catch ex As Exception
                MessageBox.Show(ex.Message)

            End Try

            .Dispose()
        End With

        BrisiSiteZapisi = RezultOP
    End Function


    ''' <summary>
    ''' Copies one reader row into ArtSite by column name, so the reader must come from a Select *
    ''' on eKatart. The text fields except Rabat_Dali are trimmed. Decimal columns are turned into
    ''' text and passed through TxtVoDec rather than cast directly.
    ''' </summary>
    Private Shared Sub DodeliPolinja(ByRef ArtSite As ArtPolinja, ByVal SqlRead As SqlCeDataReader)

        With ArtSite
            .Sifra_Art = ObjVoStr(SqlRead("Sifra_Art")).Trim
            .ImeArt = ObjVoStr(SqlRead("ImeArt")).Trim
            .EdMera = ObjVoStr(SqlRead("EdMera")).Trim
            ' Nom goes through Convert.ToString, which turns a DBNull into an empty string before
            ' Trim is applied.
            .Nom = Convert.ToString(SqlRead("Nom")).Trim
            .Cena = TxtVoDec(SqlRead("Cena").ToString)
            .Sostojba = TxtVoDec(SqlRead("Sostojba").ToString)
            .ProcOsn = TxtVoDec(SqlRead("ProcOsn").ToString)
            .SodrziEd = TxtVoDec(SqlRead("SodrziEd").ToString)
            .ImaKomerc = ObjVoInt(SqlRead("ImaKomerc"))
            .Tezina = ObjVoSingle(SqlRead("Tezina").ToString)
            .ProcAlk = TxtVoDec(SqlRead("ProcAlk").ToString)
            .MalCena = TxtVoDec(SqlRead("MalCena").ToString)
            .GotCena = TxtVoDec(SqlRead("GotCena").ToString)
            .Sifra_Amb = ObjVoStr(SqlRead("Sifra_Amb")).Trim
            .KolkuDrg = TxtVoDec(SqlRead("KolkuDrg").ToString)
            .Rabat_Dali = ObjVoStr(SqlRead("Rabat_Dali"))

            .Reden_Broj = ObjVoInt(SqlRead("Reden_Broj"))


        End With
    End Sub

    ''' <summary>
    ''' Prepares the insert used by ZacuvajKatart. It covers 16 columns and leaves out Reden_Broj,
    ''' so a new article gets the table's default for that column.
    ''' </summary>
    Private Shared Sub PodgotviZacuvajKatart()

        If Not (cmdZacuvajKatart Is Nothing) Then
            Exit Sub
        End If

        cmdZacuvajKatart = New SqlCeCommand()

        Try


            With cmdZacuvajKatart

                .Connection = cn
                .CommandType = CommandType.Text

                .CommandText = "Insert eKatart (Sifra_Art, ImeArt, EdMera, Nom, Cena, Sostojba, ProcOsn, SodrziEd, ImaKomerc, Tezina, ProcAlk, MalCena, GotCena, Sifra_Amb, KolkuDrg, Rabat_Dali)" _
                                    + " Values(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?) "


                .Parameters.Clear()

                ' The parameters must be added in the same order as the column list. ZacuvajKatart
                ' fills them by index 0 to 15, not by name.
                .Parameters.Add(New SqlCeParameter("Sifra_Art", SqlDbType.NVarChar))
                .Parameters(0).Size = 20
                .Parameters.Add(New SqlCeParameter("ImeArt", SqlDbType.NVarChar))
                .Parameters(1).Size = 40
                .Parameters.Add(New SqlCeParameter("EdMera", SqlDbType.NVarChar))
                .Parameters(2).Size = 5
                .Parameters.Add(New SqlCeParameter("Nom", SqlDbType.NVarChar))
                .Parameters(3).Size = 50

                .Parameters.Add(New SqlCeParameter("Cena", SqlDbType.Decimal))
                .Parameters.Add(New SqlCeParameter("Sostojba", SqlDbType.Decimal))
                .Parameters.Add(New SqlCeParameter("ProcOsn", SqlDbType.Decimal))
                .Parameters.Add(New SqlCeParameter("SodrziEd", SqlDbType.Decimal))
                .Parameters.Add(New SqlCeParameter("ImaKomerc", SqlDbType.Int))
                .Parameters.Add(New SqlCeParameter("Tezina", SqlDbType.Float))

                .Parameters.Add(New SqlCeParameter("ProcAlk", SqlDbType.Decimal))
                .Parameters.Add(New SqlCeParameter("MalCena", SqlDbType.Decimal))
                .Parameters.Add(New SqlCeParameter("GotCena", SqlDbType.Decimal))
                ' Sifra_Amb is a fixed-length 6-character value and Rabat_Dali a single character.
                ' In the update, these two and the code are given their sizes in the constructor.
                .Parameters.Add(New SqlCeParameter("Sifra_Amb", SqlDbType.NChar, 6))
                .Parameters.Add(New SqlCeParameter("KolkuDrg", SqlDbType.Decimal))
                .Parameters.Add(New SqlCeParameter("Rabat_Dali", SqlDbType.NChar, 1))


                .Prepare()
            End With

        Catch ExceptionSqlCe As SqlCeException
            UnvCE.PrikaziCEGreska(ExceptionSqlCe)
        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try
    End Sub


    ''' <summary>
    ''' Inserts ArtSite as a new row through the cached command. It returns True when the insert
    ''' runs without an exception. On a SqlCeException it first shows the article code and then the
    ''' error details.
    ''' </summary>
    Public Shared Function ZacuvajKatart(ByVal ArtSite As ArtPolinja) As Boolean

        'Se koristi za vnesuvanje nov artikal pri fakturirnje na gotov. 
        'Dodadeno sasvim prilagodeno zatoa sto nema da se polni cela. Mozebi sega treba da se napravi generalno celoto
        Dim RezultPovratKod As Boolean = False
        Dim BrZapisi As Decimal

        PodgotviZacuvajKatart()

        ' Pending window messages are processed before the insert starts.
        Application.DoEvents()

        BrZapisi = 1

        With cmdZacuvajKatart

            ' The index order here must match the order of the Add calls in PodgotviZacuvajKatart.
            ' Swapping two lines would write values into the wrong columns without any error when
            ' the types are compatible.
            .Parameters(0).Value = ArtSite.Sifra_Art
            .Parameters(1).Value = ArtSite.ImeArt
            .Parameters(2).Value = ArtSite.EdMera
            .Parameters(3).Value = ArtSite.Nom
            .Parameters(4).Value = ArtSite.Cena
            .Parameters(5).Value = ArtSite.Sostojba
            .Parameters(6).Value = ArtSite.ProcOsn

            .Parameters(7).Value = ArtSite.SodrziEd
            .Parameters(8).Value = ArtSite.ImaKomerc
            .Parameters(9).Value = ArtSite.Tezina
            .Parameters(10).Value = ArtSite.ProcAlk
            .Parameters(11).Value = ArtSite.MalCena
            .Parameters(12).Value = ArtSite.GotCena
            .Parameters(13).Value = ArtSite.Sifra_Amb
            .Parameters(14).Value = ArtSite.KolkuDrg
            .Parameters(15).Value = ArtSite.Rabat_Dali

            Try

                .ExecuteNonQuery()
                RezultPovratKod = True

            Catch ExceptionSqlCe As SqlCeException
                MessageBox.Show("Nov artikl " + ArtSite.Sifra_Art)
                UnvCE.PrikaziCEGreska(ExceptionSqlCe)

            Catch ex As Exception
                MessageBox.Show(ex.Message)

            End Try
        End With

        ZacuvajKatart = RezultPovratKod

    End Function

    ''' <summary>
    ''' Loads the whole eKatart table, ordered by name, into VoDataSet. It returns False on any
    ''' error, because RezultPovratKod is only set to True after Fill succeeds.
    ''' </summary>
    Public Shared Function PreglArt(ByVal VoDataSet As DataSet) As Boolean

        Dim RezultPovratKod As Boolean
        Dim PretpreglCmdSqlCe = New SqlCeCommand()
        Dim sparAdapt As SqlCeDataAdapter

        With PretpreglCmdSqlCe

            .Connection = cn
            .CommandType = CommandType.Text

            .CommandText = "Select * From eKatart ORDER BY ImeArt"

        End With

        Try

            sparAdapt = New SqlCeDataAdapter()
            sparAdapt.SelectCommand = PretpreglCmdSqlCe

            sparAdapt.Fill(VoDataSet, ImeTabelaVoDataSet)
            RezultPovratKod = True

        Catch ExceptionSqlCe As SqlCeException

            UnvCE.PrikaziCEGreska(ExceptionSqlCe)

        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try

        PretpreglCmdSqlCe.Dispose()
        PretpreglCmdSqlCe = Nothing

        Return RezultPovratKod

    End Function

    ''' <summary>
    ''' Prepares the full-row update used by IzmeniKatart. Sifra_Art is the last parameter because
    ''' it is the WHERE key after the 15 SET columns, and it cannot itself be changed by this
    ''' update.
    ''' </summary>
    Private Shared Sub PodgotviIzmeniKatart()

        If Not (cmdIzmeniKatart Is Nothing) Then
            Exit Sub
        End If

        cmdIzmeniKatart = New SqlCeCommand()

        Try


            With cmdIzmeniKatart

                .Connection = cn
                .CommandType = CommandType.Text

                .CommandText = "Update eKatart SET ImeArt=?, EdMera=?, Nom=?, Cena=?, Sostojba=?, ProcOsn=?, SodrziEd=?, ImaKomerc=?, Tezina=?, ProcAlk=?, MalCena=?" _
                               + ", GotCena=?, Sifra_Amb=?, KolkuDrg=?, Rabat_Dali=?" _
                               + " WHERE Sifra_Art=?"


                .Parameters.Clear()

                .Parameters.Add(New SqlCeParameter("ImeArt", SqlDbType.NVarChar, 40))
                .Parameters.Add(New SqlCeParameter("EdMera", SqlDbType.NVarChar, 5))
                .Parameters.Add(New SqlCeParameter("Nom", SqlDbType.NVarChar, 50))

                .Parameters.Add(New SqlCeParameter("Cena", SqlDbType.Decimal))
                .Parameters.Add(New SqlCeParameter("Sostojba", SqlDbType.Decimal))
                .Parameters.Add(New SqlCeParameter("ProcOsn", SqlDbType.Decimal))
                .Parameters.Add(New SqlCeParameter("SodrziEd", SqlDbType.Decimal))
                .Parameters.Add(New SqlCeParameter("ImaKomerc", SqlDbType.Int))
                .Parameters.Add(New SqlCeParameter("Tezina", SqlDbType.Float))

                .Parameters.Add(New SqlCeParameter("ProcAlk", SqlDbType.Decimal))
                .Parameters.Add(New SqlCeParameter("MalCena", SqlDbType.Decimal))
                .Parameters.Add(New SqlCeParameter("GotCena", SqlDbType.Decimal))
                .Parameters.Add(New SqlCeParameter("Sifra_Amb", SqlDbType.NChar, 6))

                .Parameters.Add(New SqlCeParameter("KolkuDrg", SqlDbType.Decimal))
                .Parameters.Add(New SqlCeParameter("Rabat_Dali", SqlDbType.NChar, 1))

                .Parameters.Add(New SqlCeParameter("Sifra_Art", SqlDbType.NVarChar, 20))


                .Prepare()
            End With

        Catch ExceptionSqlCe As SqlCeException
            UnvCE.PrikaziCEGreska(ExceptionSqlCe)
        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Overwrites every stored column of the article with code ArtSite.Sifra_Art. If no row has
    ''' that code, zero rows are affected and the function still returns True, because the
    ''' affected-row count is not checked.
    ''' </summary>
    Public Shared Function IzmeniKatart(ByVal ArtSite As ArtPolinja) As Boolean

        'Pri snimanje TekstBokser kolicina 0 pobrzo ja vnesuva po katart
        Dim RezultPovratKod As Boolean = False

        PodgotviIzmeniKatart()

        Try

            With cmdIzmeniKatart


                ' Indexes 0 to 14 follow the SET list and index 15 is the key. Any new column has
                ' to be added to both the SQL text and the Add sequence at the same position.
                .Parameters(0).Value = ArtSite.ImeArt
                .Parameters(1).Value = ArtSite.EdMera
                .Parameters(2).Value = ArtSite.Nom
                .Parameters(3).Value = ArtSite.Cena
                .Parameters(4).Value = ArtSite.Sostojba
                .Parameters(5).Value = ArtSite.ProcOsn
                .Parameters(6).Value = ArtSite.SodrziEd
                .Parameters(7).Value = ArtSite.ImaKomerc
                .Parameters(8).Value = ArtSite.Tezina

                .Parameters(9).Value = ArtSite.ProcAlk

                .Parameters(10).Value = ArtSite.MalCena
                .Parameters(11).Value = ArtSite.GotCena
                .Parameters(12).Value = ArtSite.Sifra_Amb

                .Parameters(13).Value = ArtSite.KolkuDrg
                .Parameters(14).Value = ArtSite.Rabat_Dali

                .Parameters(15).Value = ArtSite.Sifra_Art

                .ExecuteNonQuery()
                RezultPovratKod = True
            End With

        Catch ExceptionSqlCe As SqlCeException
            MessageBox.Show("Nov artikl " + ArtSite.Sifra_Art)
            UnvCE.PrikaziCEGreska(ExceptionSqlCe)
        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try

        IzmeniKatart = RezultPovratKod


    End Function
    ''' <summary>
    ''' Prepares a statement that sets Sostojba to an absolute value for one code, unlike
    ''' AzurirajZaliha, which adds to the current value.
    ''' </summary>
    Private Shared Sub PodgotviVnesiZaliha()

        If Not (cmdVnesiZaliha Is Nothing) Then
            Exit Sub
        End If

        cmdVnesiZaliha = New SqlCeCommand()

        Try


            With cmdVnesiZaliha

                .Connection = cn
                .CommandType = CommandType.Text

                .CommandText = "Update eKatart SET Sostojba=? WHERE Sifra_Art=?"


                .Parameters.Clear()

                .Parameters.Add(New SqlCeParameter("Sostojba", SqlDbType.Decimal))
                .Parameters.Add(New SqlCeParameter("Sifra_Art", SqlDbType.NVarChar, 20))

                .Prepare()
            End With

        Catch ExceptionSqlCe As SqlCeException
            UnvCE.PrikaziCEGreska(ExceptionSqlCe)
        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Replaces the stock of one article with Zaliha. For example, stock 10 with Zaliha 4 leaves 4.
    ''' A code that matches no row still returns True.
    ''' </summary>
    Public Shared Function VnesiZalihaZaArt(ByVal Sifra_Art As String, ByVal Zaliha As Decimal) As Boolean
        Dim RezultOP As Boolean = False

        PodgotviVnesiZaliha()

        With cmdVnesiZaliha

            .Parameters(0).Value = Zaliha
            .Parameters(1).Value = Sifra_Art

            Try
                .ExecuteNonQuery()
                RezultOP = True

            Catch ExceptionSqlCe As SqlCeException
                MessageBox.Show(ExceptionSqlCe.Message, "Vnes zaliha za art. " + Sifra_Art)
                UnvCE.PrikaziCEGreska(ExceptionSqlCe)

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try

        End With

        VnesiZalihaZaArt = RezultOP
    End Function
    ''' <summary>
    ''' Prepares the combined update of stock and price for one code. The parameter order is
    ''' Sostojba, Cena, then Sifra_Art.
    ''' </summary>
    Private Shared Sub PodgotviVnesiZalihaICena()

        If Not (cmdVnesiZalihaICena Is Nothing) Then
            Exit Sub
        End If

        cmdVnesiZalihaICena = New SqlCeCommand()

        Try


            With cmdVnesiZalihaICena

                .Connection = cn
                .CommandType = CommandType.Text

                .CommandText = "Update eKatart SET Sostojba=?, Cena=? WHERE Sifra_Art=?"


                .Parameters.Clear()

                .Parameters.Add(New SqlCeParameter("Sostojba", SqlDbType.Decimal))
                .Parameters.Add(New SqlCeParameter("Cena", SqlDbType.Decimal))
                .Parameters.Add(New SqlCeParameter("Sifra_Art", SqlDbType.NVarChar, 20))

                .Prepare()
            End With

        Catch ExceptionSqlCe As SqlCeException
            UnvCE.PrikaziCEGreska(ExceptionSqlCe)
        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Sets both stock and price in one statement, so the two values change together. A code that
    ''' matches no row still returns True.
    ''' </summary>
    Public Shared Function VnesiZalihaICenaZaArt(ByVal Sifra_Art As String, ByVal Zaliha As Decimal, ByVal Cena As Decimal) As Boolean
        Dim RezultOP As Boolean = False

        PodgotviVnesiZalihaICena()

        With cmdVnesiZalihaICena

            .Parameters(0).Value = Zaliha
            .Parameters(1).Value = Cena
            .Parameters(2).Value = Sifra_Art

            Try
                .ExecuteNonQuery()
                RezultOP = True

            Catch ExceptionSqlCe As SqlCeException
                MessageBox.Show(ExceptionSqlCe.Message, "Vnes zaliha za art. " + Sifra_Art)
                UnvCE.PrikaziCEGreska(ExceptionSqlCe)

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try

        End With

        VnesiZalihaICenaZaArt = RezultOP
    End Function
    Private Shared Sub PodgotviAzurirajZaliha()

        If Not (cmdAzurirajZaliha Is Nothing) Then
            Exit Sub
        End If

        cmdAzurirajZaliha = New SqlCeCommand()

        Try


            With cmdAzurirajZaliha

                .Connection = cn
                .CommandType = CommandType.Text

                .CommandText = "Update eKatart Set Sostojba = Sostojba + ? Where Sifra_Art = ? "

                .Parameters.Clear()

                .Parameters.Add(New SqlCeParameter("Kolic", SqlDbType.Decimal))
                .Parameters.Add(New SqlCeParameter("Sifra_Art", SqlDbType.NVarChar))
                .Parameters(1).Size = 20


                .Prepare()
            End With

        Catch ExceptionSqlCe As SqlCeException
            UnvCE.PrikaziCEGreska(ExceptionSqlCe)
        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Adds wKolic to the current stock of wSifArt, so a negative quantity lowers it. For example,
    ''' stock 10 with wKolic -3 leaves 7. It builds its own command each time so that it can join
    ''' the caller's transaction.
    ''' </summary>
    Public Shared Function AzurirajZaliha(ByVal sqlTransCE As SqlCeTransaction, ByVal wSifOe As String, _
                                        ByVal wSifArt As String, ByVal wKolic As Decimal) As Boolean

        Dim cmdAzurZal As New SqlCeCommand()
        Dim RezultOK As Boolean = False

        With cmdAzurZal

            .Connection = cn
            .CommandType = CommandType.Text

            ' The command joins sqlTransCE only when one is given. Otherwise it runs outside any
            ' transaction.
            If Not (sqlTransCE Is Nothing) Then
                .Transaction = sqlTransCE
            End If

            .CommandText = "Update eKatart set Sostojba = Sostojba + ? Where Sifra_Art = ? "

            .Parameters.Clear()

            ' These parameters are added by value and take their types from wKolic and wSifArt.
            ' They bind by position to the two ? marks.
            .Parameters.Add("Kolic", wKolic)
            .Parameters.Add("Sifra_Art", wSifArt)

            ' Only SqlCeException is caught here, and it is shown as a plain message. Any other
            ' exception passes out of this function to the caller.
            Try
                .ExecuteNonQuery()
                RezultOK = True
            Catch ExceptionSqlCe As SqlCeException
                MessageBox.Show(ExceptionSqlCe.Message)
            End Try

            .Dispose()

        End With

        AzurirajZaliha = RezultOK

    End Function

    'Ne ja brisam ova funkcija koja bara od eKatart zatoa sto mi treba za multi barkod kako podrazbirana name
    Private Shared Function ZemiPrvArtiklOdKatartSoNom(ByVal Nom As String, ByRef SifraArt As String) As Boolean

        ' An empty or whitespace-only Nom is rejected before any query runs, and the function
        ' returns False.
        If Nom.Trim = "" Then
            ZemiPrvArtiklOdKatartSoNom = False
            Exit Function
        End If

        Dim RezultOK As Boolean = False
        Dim cmdZemiArtKatart As SqlCeCommand
        Dim SqlRead As SqlCeDataReader

        cmdZemiArtKatart = New SqlCeCommand()

        With cmdZemiArtKatart
            .Connection = cn
            .CommandType = CommandType.Text

            ' There is no ORDER BY, so when several articles share the same Nom, the query does
            ' not fix which one is read first. The code copied into SifraArt is not trimmed,
            ' unlike in DodeliPolinja.
            .CommandText = "Select * From eKatart Where Nom = ?"
            .Parameters.Clear()

            .Parameters.Add("Nom", Nom)

            Try
                SqlRead = cmdZemiArtKatart.ExecuteReader()
                If SqlRead.Read Then
                    SifraArt = ObjVoStr(SqlRead("Sifra_Art"))
                    RezultOK = True
                End If
                SqlRead.Close()

            Catch ExceptionSqlCe As SqlCeException
                UnvCE.PrikaziCEGreska(ExceptionSqlCe)

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try

            .Dispose()
        End With

        ZemiPrvArtiklOdKatartSoNom = RezultOK
    End Function

    ''' <summary>
    ''' Finds an article code for Nom in two steps. It first looks for an eKatart row whose Nom
    ''' matches, then falls back to BazaABarKodCE.ZemiStr and takes the Sifra_Art of the row it
    ''' returns. SifraArt is set only when one of the two steps finds a match. An empty or
    ''' whitespace-only Nom returns False at once.
    ''' </summary>
    Public Shared Function ZemiPrvArtiklSoNom(ByVal Nom As String, ByRef SifraArt As String) As Boolean
        Dim ArtBarPoln As BazaABarKodCE.ABarPolinja

        If Nom.Trim = "" Then
            ZemiPrvArtiklSoNom = False
            Exit Function
        End If

        If ZemiPrvArtiklOdKatartSoNom(Nom, SifraArt) Then
            ZemiPrvArtiklSoNom = True
            Exit Function
        End If

        If BazaABarKodCE.ZemiStr(Nom, ArtBarPoln) Then
            SifraArt = ArtBarPoln.Sifra_Art
            ZemiPrvArtiklSoNom = True
            Exit Function
        End If

        ZemiPrvArtiklSoNom = False


    End Function
    ''' <summary>
    ''' Prepares the update of Reden_Broj for one code. This is the field that ZemiLista filters and
    ''' sorts on.
    ''' </summary>
    Private Shared Sub PodgotviVnesiRbrLista()

        If Not (cmdVnesiRbrLista Is Nothing) Then
            Exit Sub
        End If

        cmdVnesiRbrLista = New SqlCeCommand()

        Try


            With cmdVnesiRbrLista

                .Connection = cn
                .CommandType = CommandType.Text

                .CommandText = "Update eKatart SET Reden_Broj=? WHERE Sifra_Art=?"


                .Parameters.Clear()

                .Parameters.Add(New SqlCeParameter("Reden_Broj", SqlDbType.Int))
                .Parameters.Add(New SqlCeParameter("Sifra_Art", SqlDbType.NVarChar, 20))

                .Prepare()
            End With

        Catch ExceptionSqlCe As SqlCeException
            UnvCE.PrikaziCEGreska(ExceptionSqlCe)
        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Sets the list position of one article. A value above 0 puts it into the ZemiLista order at
    ''' that place, and 0 or less removes it from the list. A code that matches no row still returns
    ''' True.
    ''' </summary>
    Public Shared Function VnesiRbrLista(ByVal Sifra_Art As String, ByVal Reden_Broj As Integer) As Boolean
        Dim RezultOP As Boolean = False

        PodgotviVnesiRbrLista()

        With cmdVnesiRbrLista

            .Parameters(0).Value = Reden_Broj
            .Parameters(1).Value = Sifra_Art

            Try
                .ExecuteNonQuery()
                RezultOP = True

            Catch ExceptionSqlCe As SqlCeException
                MessageBox.Show(ExceptionSqlCe.Message, "Vnes rbr za art. " + Sifra_Art)
                UnvCE.PrikaziCEGreska(ExceptionSqlCe)

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try

        End With

        VnesiRbrLista = RezultOP
    End Function

End Class
