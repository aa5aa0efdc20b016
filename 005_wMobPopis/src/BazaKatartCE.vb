''' <summary>
''' Reads and writes article rows of the eKatart table through SQL Server Compact commands, moving
''' each row between the database and an ArtPolinja structure or a DataSet table. The lookup by
''' Sifra_Art, the full insert and update, and the Vnesi setters use commands kept in shared fields.
''' Each Podgotvi routine builds and prepares its command once against cn, and the public method
''' only sets parameter values and executes it. CmdInicSite disposes all of them, so the next call
''' rebuilds them. List queries build a fresh command per call and either fill ImeTabelaVoDataSet in
''' a DataSet or grow an ArtPolinja array row by row through DodeliPolinja. Database errors are
''' caught inside the methods and shown in message boxes, so the caller sees only a False or -1
''' result.
''' </summary>
Public Class BazaKatartCE
    ''' <summary>
    ''' Cached commands, one per Podgotvi routine. Nothing means not built yet, and that is the only
    ''' test the Podgotvi routines make before building.
    ''' </summary>
    Public Shared cmdZemiStrEden As SqlServerCe.SqlCeCommand
    Public Shared cmdZacuvajKatart As SqlServerCe.SqlCeCommand
    Public Shared cmdIzmeniKatart As SqlServerCe.SqlCeCommand
    Public Shared cmdAzurirajZaliha As SqlServerCe.SqlCeCommand
    Public Shared cmdVnesiZaliha As SqlServerCe.SqlCeCommand
    Public Shared cmdVnesiZalihaICena As SqlServerCe.SqlCeCommand
    Public Shared cmdVnesiRbrLista As SqlServerCe.SqlCeCommand
    Public Shared cmdVnesiPodelba As SqlServerCe.SqlCeCommand

    ''' <summary>
    ''' Table name that every Fill in this class uses inside the caller's DataSet, so callers read
    ''' results from VoDataSet.Tables(ImeTabelaVoDataSet); changing it moves where all list results
    ''' land.
    ''' </summary>
    Public Shared ImeTabelaVoDataSet As String = "eKatart"

    ''' <summary>
    ''' One eKatart row in memory. DodeliPolinja fills every field from a reader, and ZacuvajKatart
    ''' and IzmeniKatart write all fields except Reden_Broj back. Reden_Broj reaches the table only
    ''' through VnesiRbrLista.
    ''' </summary>
    Public Structure ArtPolinja
        Public Sifra_Art As String

        Public ImeArt As String
        Public EdMera As String
        Public Nom As String
        Public Cena As Decimal
        Public Sostojba As Decimal

        '------ pomali vrednosti
        Public ProcOsn As Decimal           '  Procent za osnovica
        Public SodrziEd As Decimal          '  Osnovica sodrzi edinici
        Public ImaKomerc As Integer
        Public Tezina As Single             ' brutona tezina kga
        Public ProcAlk As Decimal           ' Alkoholen procent
        Public MalCena, GotCena As Decimal  '     Cena na 1 gt, cena na 1 malo
        Public Sifra_Amb As String          ' kod ambalaza
        Public KolkuDrg As Decimal          ' kolku e pakuvanje vo drugata
        '--------------------------------------
        Public Rabat_Dali As String        ' Kodot dali cena za artiklot se figure pri resavanje na rabatite
        Public Reden_Broj As Integer        ' Mesto od prvo do poslednoto pri listanje (koristi se za prebaruvanje od-do)
        Public Sifra_Podelba As String      ' Podelba na artiklot
    End Structure

    ''' <summary>
    ''' Disposes every cached command and sets its field to Nothing. The Podgotvi routines test only
    ''' for Nothing, so after this call each command is built and prepared again on its next use,
    ''' against whatever cn holds at that moment. The IsNot Nothing checks let this run even when
    ''' nothing was built yet.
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
        If cmdVnesiPodelba IsNot Nothing Then cmdVnesiPodelba.Dispose()
        cmdVnesiPodelba = Nothing
    End Sub

#Region "For selektov By SifArt"

    ''' <summary>
    ''' Builds the parameterized lookup by Sifra_Art once. The single ? placeholder binds by
    ''' position to parameter 0, which ZemiStr sets before every execution.
    ''' </summary>
    Private Shared Sub PodgotviZemiStrEden()
        If cmdZemiStrEden IsNot Nothing Then Exit Sub

        cmdZemiStrEden = New SqlServerCe.SqlCeCommand
        Try
            With cmdZemiStrEden
                .Connection = cn
                .CommandType = CommandType.Text
                .CommandText = "Select * From eKatart Where Sifra_Art=?"

                .Parameters.Clear()
                .Parameters.Add("Sifra_Art", SqlDbType.NVarChar)
                .Parameters(0).Size = 20

                ' Prepare runs after the parameter is declared, so the statement is compiled with
                ' its type and size and then reused by every lookup.
                .Prepare()
            End With
        Catch err As SqlServerCe.SqlCeException
            PrikaziCEGreska(err)
        Catch ex As Exception
            MessageBox.Show(ex.GetBaseException().ToString & " " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the first row whose Sifra_Art equals SifArt into ArtSite and returns True. When no row
    ''' matches, ArtSite is left as the caller passed it and the result is False; a database error
    ''' also gives False after the message is shown.
    ''' </summary>
    Public Shared Function ZemiStr(ByVal SifArt As String, ByRef ArtSite As ArtPolinja) As Boolean
        Dim DaNe As Boolean = False
        Dim rdr As SqlServerCe.SqlCeDataReader

        PodgotviZemiStrEden()
        Try
            With cmdZemiStrEden
                .Parameters(0).Value = SifArt
                ' SingleRow tells the provider that one row is wanted, which fits a lookup on the
                ' article code; Read is then called once.
                rdr = .ExecuteReader(CommandBehavior.SingleRow)
                If Not rdr.Read Then
                    DaNe = False
                Else
                    DodeliPolinja(ArtSite, rdr)
                    DaNe = True
                End If
                rdr.Close()
            End With
        Catch err As SqlServerCe.SqlCeException
            PrikaziCEGreska(err)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        Return DaNe
    End Function

    ''' <summary>
    ''' DataSet overload with full rows. Results go to the ImeTabelaVoDataSet table and the return
    ''' value stays -1, because only the array path counts rows.
    ''' </summary>
    Public Shared Function ZemiStr(ByVal ImeArtPoc As String, ByVal OdPocetok As Boolean, ByVal MaxZapisi As Integer, ByVal VoDataSet As DataSet) As Integer
        Return ZemiStr(True, ImeArtPoc, OdPocetok, MaxZapisi, Nothing, VoDataSet, False)
    End Function

    ''' <summary>
    ''' Array overload. It fills ArtSiteNiza in name order and returns the last index used, for
    ''' example 2 for three matches, or -1 when nothing matched or the query failed.
    ''' </summary>
    Public Shared Function ZemiStr(ByVal ImeArtPoc As String, ByVal OdPocetok As Boolean, ByVal MaxZapisi As Integer, ByRef ArtSiteNiza() As ArtPolinja) As Integer
        Return ZemiStr(False, ImeArtPoc, OdPocetok, MaxZapisi, ArtSiteNiza, Nothing, False)
    End Function

    ''' <summary>
    ''' Same as the first DataSet overload, but Skrateno = True picks the short column list built in
    ''' the private worker.
    ''' </summary>
    Public Shared Function ZemiStr(ByVal ImeArtPoc As String, ByVal OdPocetok As Boolean, ByVal MaxZapisi As Integer, ByVal VoDataSet As DataSet, ByVal Skrateno As Boolean) As Integer
        Return ZemiStr(True, ImeArtPoc, OdPocetok, MaxZapisi, Nothing, VoDataSet, Skrateno)
    End Function

    ''' <summary>
    ''' Shared worker for the name search. It builds a LIKE pattern from ImeArtPoc, may add a second
    ''' pattern for another form of the text, and chooses the full or short column list. It then
    ''' either fills the DataSet or reads rows into the array. The return value is the highest array
    ''' index filled, so it is -1 on the DataSet path, when nothing matches and on any error.
    ''' </summary>
    Private Shared Function ZemiStr(ByVal VratiVoDataSet As Boolean, ByVal ImeArtPoc As String, ByVal OdPocetok As Boolean, ByVal MaxZapisi As Integer, ByRef ArtSiteNiza() As ArtPolinja, ByRef VoDataSet As DataSet, ByVal Skrateno As Boolean) As Integer
        Dim cmd As New SqlServerCe.SqlCeCommand
        Dim rdr As SqlServerCe.SqlCeDataReader
        Dim BrojRedovi As Integer = -1
        Dim StrUslovImeArtNoviBukvi As String = Nothing
        Dim StrUslovImeArtKlasGolemi As String

        Try
            With cmd
                .Connection = cn
                .CommandType = CommandType.Text
                ' OdPocetok chooses a prefix match over a contains match. Each single quote in the
                ' input is doubled so it stays inside the SQL string literal: ImeArtPoc "Ca'r"
                ' gives 'Ca''r%' when OdPocetok is True and '%Ca''r%' when it is False.
                If OdPocetok Then
                    StrUslovImeArtKlasGolemi = "'" & Replace(ImeArtPoc, "'", "''") & "%'"
                Else : StrUslovImeArtKlasGolemi = "'%" & Replace(ImeArtPoc, "'", "''") & "%'"
                End If

                ' When AdjNasiBukvi_Z_S_C returns True, it has written a second form of the search
                ' text into StrUslovImeArtNoviBukvi. That form gets the same quoting and
                ' wildcards, and the query matches either form through OR. When it returns False,
                ' only the first pattern is used.
                If AdjNasiBukvi_Z_S_C(ImeArtPoc, StrUslovImeArtNoviBukvi) Then
                    If OdPocetok Then
                        StrUslovImeArtNoviBukvi = "'" & Replace(StrUslovImeArtNoviBukvi, "'", "''") & "%'"
                    Else : StrUslovImeArtNoviBukvi = "'%" & Replace(StrUslovImeArtNoviBukvi, "'", "''") & "%'"
                    End If

                    ' The short list returns Sifra_Art, the name lowered as ImeArtMali, Cena,
                    ' Sostojba and a second copy of Sifra_Art named Sifra_Art_Mali. It lacks most
                    ' columns DodeliPolinja reads, and only the DataSet overload passes Skrateno =
                    ' True, so it never reaches the array path.
                    If Skrateno Then
                        .CommandText = "Select Sifra_Art, lower(ImeArt) as ImeArtMali, Cena, Sostojba, Sifra_Art as Sifra_Art_Mali From eKatart Where Imeart like " _
                        & StrUslovImeArtKlasGolemi & " or Imeart like " & StrUslovImeArtNoviBukvi _
                        & " order by ImeArt"
                    Else : .CommandText = "Select * From eKatart Where Imeart like " _
                                       & StrUslovImeArtKlasGolemi & " or Imeart like " & StrUslovImeArtNoviBukvi _
                                       & " order by ImeArt"
                    End If
                Else

                    If Skrateno Then
                        .CommandText = "Select Sifra_Art, lower(ImeArt) as ImeArtMali, Cena, Sostojba, Sifra_Art as Sifra_Art_Mali From eKatart Where Imeart like " _
                        & StrUslovImeArtKlasGolemi _
                        & " order by ImeArt"
                    Else
                        .CommandText = "Select * From eKatart Where Imeart like " _
                        & StrUslovImeArtKlasGolemi _
                        & " order by ImeArt"
                    End If
                End If


                ' The query is complete text with the patterns inlined, so the command carries no
                ' parameters.
                .Parameters.Clear()
                If VratiVoDataSet Then
                    Dim da As New SqlServerCe.SqlCeDataAdapter
                    da.SelectCommand = cmd
                    ' Fill adds the matching rows to the ImeTabelaVoDataSet table, creating it
                    ' when the DataSet lacks it. Rows already in a table without a primary key
                    ' stay there and the new ones are appended after them.
                    da.Fill(VoDataSet, ImeTabelaVoDataSet)
                Else
                    rdr = cmd.ExecuteReader
                    BrojRedovi = -1
                    ' Each row grows the array by one with ReDim Preserve, which copies the
                    ' earlier elements, and then DodeliPolinja fills the new last element. With no
                    ' rows the loop never runs, the array is left as passed and the result stays
                    ' -1.
                    While rdr.Read()
                        BrojRedovi += 1
                        ReDim Preserve ArtSiteNiza(BrojRedovi)
                        DodeliPolinja(ArtSiteNiza(BrojRedovi), rdr)
                    End While
                    rdr.Close()
                End If

            End With

        Catch err As SqlServerCe.SqlCeException
            ' An error resets the count to -1 even if some rows were already copied, so -1 means
            ' no usable result while the array may still hold a partial list.
            BrojRedovi = -1
            PrikaziCEGreska(err)
        Catch ex As Exception
            BrojRedovi = -1
            MessageBox.Show(ex.Message)
        End Try

        ' The text of this command changes with every input, so it is disposed here instead of
        ' being cached like the prepared commands.
        cmd.Dispose()

        Return BrojRedovi
    End Function
#End Region

#Region "For selektov ZemiListaPo..."
    ''' <summary>
    ''' Returns the rows whose Reden_broj is above 0, in ascending Reden_broj order; rows at 0 or
    ''' below are left out. It follows the same array and DataSet conventions as the name search.
    ''' ZacuvajKatart does not write Reden_Broj, and VnesiRbrLista is the method here that sets it.
    ''' </summary>
    Public Shared Function ZemiLista(ByVal VratiVoDataSet As Boolean, ByRef ArtSiteNiza() As ArtPolinja, ByRef VoDataSet As DataSet) As Integer
        Dim cmd As New SqlServerCe.SqlCeCommand
        Dim rdr As SqlServerCe.SqlCeDataReader
        Dim BrojRedovi As Integer = -1

        Try
            With cmd
                .Connection = cn
                .CommandType = CommandType.Text
                .CommandText = "Select * From eKatart Where Reden_broj>0 Order by Reden_broj"

                .Parameters.Clear()
                If VratiVoDataSet Then
                    Dim da As New SqlServerCe.SqlCeDataAdapter
                    da.SelectCommand = cmd
                    da.Fill(VoDataSet, ImeTabelaVoDataSet)
                Else
                    rdr = cmd.ExecuteReader
                    BrojRedovi = -1
                    While rdr.Read()
                        BrojRedovi += 1
                        ReDim Preserve ArtSiteNiza(BrojRedovi)
                        DodeliPolinja(ArtSiteNiza(BrojRedovi), rdr)
                    End While
                    rdr.Close()
                End If

            End With

        Catch err As SqlServerCe.SqlCeException
            BrojRedovi = -1
            PrikaziCEGreska(err)
        Catch ex As Exception
            BrojRedovi = -1
            MessageBox.Show(ex.Message)
        End Try

        cmd.Dispose()

        Return BrojRedovi
    End Function

    ''' <summary>
    ''' Returns the whole assortment joined to ePodelbiArt on Sifra_Podelba, ordered by the
    ''' Reden_broj of ePodelbiArt and then by article name. The inner join drops articles whose
    ''' Sifra_Podelba has no matching Sifra in ePodelbiArt. The DataSet path selects a short column
    ''' list plus PrvaSifra. The array path selects all article columns, so DodeliPolinja finds
    ''' every field it reads.
    ''' </summary>
    Public Shared Function ZemiCelAsortPoPodel(ByVal VratiVoDataSet As Boolean, ByRef ArtSiteNiza() As ArtPolinja, ByRef VoDataSet As DataSet) As Integer
        Dim cmd As New SqlServerCe.SqlCeCommand
        Dim rdr As SqlServerCe.SqlCeDataReader
        Dim BrojRedovi As Integer = -1
        Dim SqlSlog As String
        Dim Aos As String

        ' Configuration value read before the query. Only the exact string "D" turns on the stock
        ' filter below, and any other returned value lists all articles.
        Aos = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("AsortZalSamoPoz")

        Try
            If VratiVoDataSet Then
                SqlSlog = "Select A.Sifra_Art, A.ImeArt, A.Cena, A.Sostojba, P.PrvaSifra From eKatart A INNER JOIN ePodelbiArt P ON A.Sifra_Podelba=P.Sifra"
            Else
                SqlSlog = "Select A.*, P.PrvaSifra From eKatart A INNER JOIN ePodelbiArt P ON A.Sifra_Podelba=P.Sifra"
            End If
            If Aos = "D" Then
                ' The condition is appended to the ON clause, not to a WHERE. For an inner join
                ' that still removes rows, so only articles with Sostojba above 0 are returned.
                ' The spaces around it keep it apart from the text before and the ORDER BY after.
                SqlSlog = SqlSlog & " AND A.Sostojba>0 "
            End If
            SqlSlog = SqlSlog & " Order by P.Reden_broj, A.ImeArt"

            With cmd
                .Connection = cn
                .CommandType = CommandType.Text

                .CommandText = SqlSlog

                .Parameters.Clear()
                If VratiVoDataSet Then
                    Dim da As New SqlServerCe.SqlCeDataAdapter
                    da.SelectCommand = cmd
                    da.Fill(VoDataSet, ImeTabelaVoDataSet)
                Else
                    rdr = cmd.ExecuteReader
                    BrojRedovi = -1
                    While rdr.Read()
                        BrojRedovi += 1
                        ReDim Preserve ArtSiteNiza(BrojRedovi)
                        DodeliPolinja(ArtSiteNiza(BrojRedovi), rdr)
                    End While
                    rdr.Close()
                End If

            End With

        Catch err As SqlServerCe.SqlCeException
            BrojRedovi = -1
            PrikaziCEGreska(err)
        Catch ex As Exception
            BrojRedovi = -1
            MessageBox.Show(ex.Message)
        End Try

        cmd.Dispose()

        Return BrojRedovi
    End Function

    ''' <summary>
    ''' Returns articles whose Sifra_Podelba starts with Sif_Prv_Podel, ordered by the ePodelbiArt
    ''' Reden_broj. The code's length is read before the Try, so passing Nothing raises the error to
    ''' the caller instead of showing a message.
    ''' </summary>
    Public Shared Function ZemiAsortPo1Podel(ByVal VratiVoDataSet As Boolean, ByVal Sif_Prv_Podel As String, ByRef ArtSiteNiza() As ArtPolinja, ByRef VoDataSet As DataSet) As Integer
        Dim cmd As New SqlServerCe.SqlCeCommand
        Dim rdr As SqlServerCe.SqlCeDataReader
        Dim BrojRedovi As Integer = -1
        Dim SqlSlog As String
        Dim SifraLen As Integer
        Dim Aos As String

        SifraLen = Sif_Prv_Podel.Length()
        Aos = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("AsortZalSamoPoz")

        Try
            If VratiVoDataSet Then
                SqlSlog = "Select A.Sifra_Art, A.ImeArt, A.EdMera, A.Cena, A.Sostojba"
            Else
                SqlSlog = "Select A.*"
            End If
            ' The prefix test compares the first SifraLen characters of Sifra_Podelba with the
            ' code. For "01", SifraLen is 2 and the text becomes
            ' Substring(A.Sifra_Podelba,1,2)='01', which matches "01" and "0105" but not "1001".
            ' Quotes in the code are doubled as in the name search.
            SqlSlog = SqlSlog & " FROM eKatart A INNER JOIN ePodelbiArt P ON A.Sifra_Podelba=P.Sifra WHERE Substring(A.Sifra_Podelba,1," _
            & SifraLen.ToString & ")='" & Replace(Sif_Prv_Podel, "'", "''") & "' "

            If Aos = "D" Then
                SqlSlog = SqlSlog & " AND A.Sostojba>0 "
            End If
            ' Only P.Reden_broj sorts the result, so rows that share a P.Reden_broj have no
            ' defined order among themselves.
            SqlSlog = SqlSlog & " Order by P.Reden_broj"

            With cmd
                .Connection = cn
                .CommandType = CommandType.Text

                .CommandText = SqlSlog

                .Parameters.Clear()
                If VratiVoDataSet Then
                    Dim da As New SqlServerCe.SqlCeDataAdapter
                    da.SelectCommand = cmd
                    da.Fill(VoDataSet, ImeTabelaVoDataSet)
                Else
                    rdr = cmd.ExecuteReader
                    BrojRedovi = -1
                    While rdr.Read()
                        BrojRedovi += 1
                        ReDim Preserve ArtSiteNiza(BrojRedovi)
                        DodeliPolinja(ArtSiteNiza(BrojRedovi), rdr)
                    End While
                    rdr.Close()
                End If

            End With

        Catch err As SqlServerCe.SqlCeException
            BrojRedovi = -1
            PrikaziCEGreska(err)
        Catch ex As Exception
            BrojRedovi = -1
            MessageBox.Show(ex.Message)
        End Try

        cmd.Dispose()

        Return BrojRedovi
    End Function
#End Region

    ''' <summary>
    ''' Deletes every row of eKatart in one statement and returns True when it ran, including on an
    ''' already empty table.
    ''' </summary>
    Public Shared Function BrisiSiteZapisi() As Boolean
        Dim DaNe As Boolean = False
        Dim cmd As New SqlServerCe.SqlCeCommand

        With cmd
            .Connection = cn
            .CommandType = CommandType.Text
            .CommandText = "DELETE FROM eKatart"
            .Parameters.Clear()

            Try
                .ExecuteNonQuery()
                DaNe = True
            Catch err As SqlServerCe.SqlCeException
                PrikaziCEGreska(err)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
            ' Dispose sits after the Try inside the With, so the command is released both when the
            ' delete succeeds and when an error is caught.
            .Dispose()
        End With

        Return DaNe
    End Function

    ''' <summary>
    ''' Copies the current reader row into ArtSite by column name, so the reader must expose every
    ''' column named here; a missing column raises an error that the calling method catches. Text
    ''' fields pass through ObjVoStr, and most numbers pass through TxtVoDec on their string form.
    ''' Sifra_Art, ImeArt, EdMera, Nom and Sifra_Amb are trimmed, while Rabat_Dali and Sifra_Podelba
    ''' keep any padding.
    ''' </summary>
    Private Shared Sub DodeliPolinja(ByRef ArtSite As ArtPolinja, ByVal SqlRead As SqlServerCe.SqlCeDataReader)
        ArtSite.Sifra_Art = ObjVoStr(SqlRead.Item("Sifra_Art")).Trim()

        ArtSite.ImeArt = ObjVoStr(SqlRead.Item("ImeArt")).Trim()
        ArtSite.EdMera = ObjVoStr(SqlRead.Item("EdMera")).Trim()

        ' Convert.ToString turns a DBNull value into an empty string, so Trim always has a string
        ' to work on.
        ArtSite.Nom = Convert.ToString(SqlRead.Item("Nom")).Trim()
        ArtSite.Cena = TxtVoDec((SqlRead.Item("Cena")).ToString)
        ArtSite.Sostojba = TxtVoDec((SqlRead.Item("Sostojba")).ToString)

        ArtSite.ProcOsn = TxtVoDec((SqlRead.Item("ProcOsn")).ToString)
        ArtSite.SodrziEd = TxtVoDec((SqlRead.Item("SodrziEd")).ToString)
        ArtSite.ImaKomerc = ObjVoInt(SqlRead.Item("ImaKomerc"))
        ' Tezina is a Single, so it goes through ObjVoSingle after being turned into text.
        ArtSite.Tezina = ObjVoSingle((SqlRead.Item("Tezina")).ToString)
        ArtSite.ProcAlk = TxtVoDec((SqlRead.Item("ProcAlk")).ToString)
        ArtSite.MalCena = TxtVoDec((SqlRead.Item("MalCena")).ToString)
        ArtSite.GotCena = TxtVoDec((SqlRead.Item("GotCena")).ToString)
        ArtSite.Sifra_Amb = ObjVoStr(SqlRead.Item("Sifra_Amb")).Trim()
        ArtSite.KolkuDrg = TxtVoDec((SqlRead.Item("KolkuDrg")).ToString)

        ArtSite.Rabat_Dali = ObjVoStr(SqlRead.Item("Rabat_Dali"))
        ArtSite.Reden_Broj = ObjVoInt(SqlRead.Item("Reden_Broj"))
        ArtSite.Sifra_Podelba = ObjVoStr(SqlRead.Item("Sifra_Podelba"))
    End Sub

#Region "For Insert Katart"
    ''' <summary>
    ''' Builds the insert once with seventeen positional placeholders. The ? marks bind by position,
    ''' so the order of the Add calls has to match the column list, and ZacuvajKatart fills that
    ''' same order by index 0 to 16. Reden_Broj is not among the columns, so a new row gets whatever
    ''' the table supplies for it.
    ''' </summary>
    Private Shared Sub PodgotviZacuvajKatart()
        If cmdZacuvajKatart IsNot Nothing Then Exit Sub

        cmdZacuvajKatart = New SqlServerCe.SqlCeCommand
        Try
            With cmdZacuvajKatart
                .Connection = cn
                .CommandType = Data.CommandType.Text
                .CommandText = "Insert eKatart (Sifra_Art, ImeArt, EdMera, Nom, Cena, Sostojba, ProcOsn, SodrziEd, ImaKomerc, Tezina, ProcAlk, MalCena, GotCena, Sifra_Amb, KolkuDrg, Rabat_Dali, Sifra_Podelba)" + _
                                " Values(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?) "

                .Parameters.Clear()
                .Parameters.Add("Sifra_Art", SqlDbType.NVarChar)
                ' Each Size line right after its Add targets the parameter just added, by
                ' position. The Add(name, type, size) form used further down sets the same
                ' property.
                .Parameters(0).Size = 20
                .Parameters.Add("ImeArt", SqlDbType.NVarChar)
                .Parameters(1).Size = 40
                .Parameters.Add("EdMera", SqlDbType.NVarChar)
                .Parameters(2).Size = 5
                .Parameters.Add("Nom", SqlDbType.NVarChar)
                .Parameters(3).Size = 50
                .Parameters.Add("Cena", SqlDbType.Decimal)

                .Parameters.Add("Sostojba", SqlDbType.Decimal)
                .Parameters.Add("ProcOsn", SqlDbType.Decimal)
                .Parameters.Add("SodrziEd", SqlDbType.Decimal)
                .Parameters.Add("ImaKomerc", SqlDbType.Int)
                ' Float is the SQL type used for the Single field Tezina, here and in the update.
                .Parameters.Add("Tezina", SqlDbType.Float)
                .Parameters.Add("ProcAlk", SqlDbType.Decimal)
                .Parameters.Add("MalCena", SqlDbType.Decimal)
                .Parameters.Add("GotCena", SqlDbType.Decimal)
                .Parameters.Add("Sifra_Amb", SqlDbType.NChar, 6)
                .Parameters.Add("KolkuDrg", SqlDbType.Decimal)
                .Parameters.Add("Rabat_Dali", SqlDbType.NChar, 1)
                .Parameters.Add("Sifra_Podelba", SqlDbType.NVarChar, 20)

                .Prepare()
            End With
        Catch err As SqlServerCe.SqlCeException
            PrikaziCEGreska(err)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts ArtSite as a new row and returns True when the statement ran. When the provider
    ''' rejects the row, the article code is shown first, then the error report, and the result is
    ''' False.
    ''' </summary>
    Public Shared Function ZacuvajKatart(ByVal ArtSite As ArtPolinja) As Boolean
        Dim DaNe As Boolean = False
        PodgotviZacuvajKatart()

        ' DoEvents processes pending window messages before each insert, so the form can repaint
        ' and handle input while a caller inserts row after row.
        Application.DoEvents()

        With cmdZacuvajKatart
            .Parameters(0).Value = ArtSite.Sifra_Art
            .Parameters(1).Value = ArtSite.ImeArt
            .Parameters(2).Value = ArtSite.EdMera
            .Parameters(3).Value = ArtSite.Nom
            ' Decimal fields go in as Decimal values, Tezina as Single and ImaKomerc as Integer,
            ' matching the types declared in PodgotviZacuvajKatart.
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
            .Parameters(16).Value = ArtSite.Sifra_Podelba

            Try
                .ExecuteNonQuery()
                DaNe = True
            Catch err As SqlServerCe.SqlCeException
                MessageBox.Show("Nov artikl " + ArtSite.Sifra_Art)
                PrikaziCEGreska(err)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End With

        Return DaNe
    End Function
#End Region

    ''' <summary>
    ''' Fills the ImeTabelaVoDataSet table with every article sorted by name. The function name
    ''' serves as the return value, so it stays False unless Fill completes.
    ''' </summary>
    Public Shared Function PreglArt(ByVal VoDataSet As DataSet) As Boolean
        Dim da As SqlServerCe.SqlCeDataAdapter

        Dim cmd As New SqlServerCe.SqlCeCommand
        With cmd
            .Connection = cn
            .CommandType = CommandType.Text
            .CommandText = "Select * From eKatart ORDER BY ImeArt"
            Try
                da = New SqlServerCe.SqlCeDataAdapter
                da.SelectCommand = cmd
                da.Fill(VoDataSet, ImeTabelaVoDataSet)
                PreglArt = True
            Catch err As SqlServerCe.SqlCeException
                PrikaziCEGreska(err)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
            .Dispose()
        End With
    End Function

#Region " Update Katart"
    ''' <summary>
    ''' Update counterpart of the insert. The sixteen SET placeholders come first and Sifra_Art
    ''' last, because the WHERE clause follows SET in the text, so IzmeniKatart puts the key in
    ''' parameter 16.
    ''' </summary>
    Private Shared Sub PodgotviIzmeniKatart()
        If cmdIzmeniKatart IsNot Nothing Then Exit Sub

        cmdIzmeniKatart = New SqlServerCe.SqlCeCommand
        Try
            With cmdIzmeniKatart
                .Connection = cn
                .CommandType = Data.CommandType.Text
                .CommandText = "Update eKatart SET ImeArt=?, EdMera=?, Nom=?, Cena=?, Sostojba=?, ProcOsn=?, SodrziEd=?, ImaKomerc=?, Tezina=?, ProcAlk=?, MalCena=?, GotCena=?, Sifra_Amb=?, KolkuDrg=?, Rabat_Dali=?, Sifra_Podelba=? WHERE Sifra_Art=?"

                .Parameters.Clear()
                .Parameters.Add("ImeArt", SqlDbType.NVarChar, 40)
                .Parameters.Add("EdMera", SqlDbType.NVarChar, 5)
                .Parameters.Add("Nom", SqlDbType.NVarChar, 50)
                .Parameters.Add("Cena", SqlDbType.Decimal)
                .Parameters.Add("Sostojba", SqlDbType.Decimal)
                .Parameters.Add("ProcOsn", SqlDbType.Decimal)
                .Parameters.Add("SodrziEd", SqlDbType.Decimal)
                .Parameters.Add("ImaKomerc", SqlDbType.Int)
                .Parameters.Add("Tezina", SqlDbType.Float)
                .Parameters.Add("ProcAlk", SqlDbType.Decimal)
                .Parameters.Add("MalCena", SqlDbType.Decimal)
                .Parameters.Add("GotCena", SqlDbType.Decimal)
                .Parameters.Add("Sifra_Amb", SqlDbType.NChar, 6)
                .Parameters.Add("KolkuDrg", SqlDbType.Decimal)
                .Parameters.Add("Rabat_Dali", SqlDbType.NChar, 1)
                .Parameters.Add("Sifra_Podelba", SqlDbType.NVarChar, 20)
                .Parameters.Add("Sifra_Art", SqlDbType.NVarChar, 20)

                .Prepare()
            End With
        Catch err As SqlServerCe.SqlCeException
            PrikaziCEGreska(err)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites every stored field of the row whose Sifra_Art matches, except Reden_Broj. The
    ''' affected row count is not checked, so a code with no row still returns True; only an
    ''' exception gives False.
    ''' </summary>
    Public Shared Function IzmeniKatart(ByVal ArtSite As ArtPolinja) As Boolean
        Dim DaNe As Boolean = False
        PodgotviIzmeniKatart()
        Try
            With cmdIzmeniKatart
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
                .Parameters(15).Value = ArtSite.Sifra_Podelba
                .Parameters(16).Value = ArtSite.Sifra_Art

                .ExecuteNonQuery()
                DaNe = True
            End With
        Catch err As SqlServerCe.SqlCeException
            ' The update shows the same "Nov artikl" text as the insert before the provider's
            ' details.
            MessageBox.Show("Nov artikl " + ArtSite.Sifra_Art)
            PrikaziCEGreska(err)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        Return DaNe
    End Function
#End Region

    ''' <summary>
    ''' Prepared setter for Sostojba alone. It replaces the stored quantity with the given value,
    ''' while AzurirajZaliha adds to it.
    ''' </summary>
    Private Shared Sub PodgotviVnesiZaliha()
        If cmdVnesiZaliha IsNot Nothing Then Exit Sub

        cmdVnesiZaliha = New SqlServerCe.SqlCeCommand
        Try
            With cmdVnesiZaliha
                .Connection = cn
                .CommandType = Data.CommandType.Text
                .CommandText = "Update eKatart SET Sostojba=? WHERE Sifra_Art=?"

                .Parameters.Clear()
                .Parameters.Add("Sostojba", SqlDbType.Decimal)
                .Parameters.Add("Sifra_Art", SqlDbType.NVarChar, 20)

                .Prepare()
            End With
        Catch err As SqlServerCe.SqlCeException
            PrikaziCEGreska(err)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes Zaliha as the new Sostojba of Sifra_Art. Like the other setters, it returns True
    ''' whenever the statement runs, whether or not a row matched. On a provider error, the message
    ''' title carries the article code before the detailed report.
    ''' </summary>
    Public Shared Function VnesiZalihaZaArt(ByVal Sifra_Art As String, ByVal Zaliha As Decimal) As Boolean
        Dim DaNe As Boolean = False
        PodgotviVnesiZaliha()
        With cmdVnesiZaliha
            .Parameters(0).Value = Zaliha
            .Parameters(1).Value = Sifra_Art

            Try
                .ExecuteNonQuery()
                DaNe = True
            Catch err As SqlServerCe.SqlCeException
                MessageBox.Show(err.Message, "Vnes zaliha za art. " & Sifra_Art)
                PrikaziCEGreska(err)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End With

        Return DaNe
    End Function


    ''' <summary>
    ''' Prepared setter that replaces Sostojba and Cena together, so both change in one row write.
    ''' </summary>
    Private Shared Sub PodgotviVnesiZalihaICena()
        If cmdVnesiZalihaICena IsNot Nothing Then Exit Sub

        cmdVnesiZalihaICena = New SqlServerCe.SqlCeCommand
        Try
            With cmdVnesiZalihaICena
                .Connection = cn
                .CommandType = Data.CommandType.Text
                .CommandText = "Update eKatart SET Sostojba=?, Cena=? WHERE Sifra_Art=?"

                .Parameters.Clear()
                .Parameters.Add("Sostojba", SqlDbType.Decimal)
                .Parameters.Add("Cena", SqlDbType.Decimal)
                .Parameters.Add("Sifra_Art", SqlDbType.NVarChar, 20)

                .Prepare()
            End With
        Catch err As SqlServerCe.SqlCeException
            PrikaziCEGreska(err)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Parameter order follows the SET list: Zaliha goes to index 0, Cena to 1 and the code to 2.
    ''' </summary>
    Public Shared Function VnesiZalihaICenaZaArt(ByVal Sifra_Art As String, ByVal Zaliha As Decimal, ByVal Cena As Decimal) As Boolean
        Dim DaNe As Boolean = False
        PodgotviVnesiZalihaICena()
        With cmdVnesiZalihaICena
            .Parameters(0).Value = Zaliha
            .Parameters(1).Value = Cena
            .Parameters(2).Value = Sifra_Art

            Try
                .ExecuteNonQuery()
                DaNe = True
            Catch err As SqlServerCe.SqlCeException
                MessageBox.Show(err.Message, "Vnes zaliha za art. " & Sifra_Art)
                PrikaziCEGreska(err)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End With

        Return DaNe
    End Function

    ''' <summary>
    ''' Prepares an additive stock statement in cmdAzurirajZaliha, which CmdInicSite disposes like
    ''' the other cached commands.
    ''' </summary>
    Private Shared Sub PodgotviAzurirajZaliha()
        If cmdAzurirajZaliha IsNot Nothing Then Exit Sub

        cmdAzurirajZaliha = New SqlServerCe.SqlCeCommand()
        Try
            With cmdAzurirajZaliha
                .Connection = cn
                .CommandType = CommandType.Text
                .CommandText = "Update eKatart Set Sostojba = Sostojba + ? Where Sifra_Art = ? "

                .Parameters.Clear()
                .Parameters.Add("Kolic", SqlDbType.Decimal)
                .Parameters.Add("Sifra_Art", SqlDbType.NVarChar)
                .Parameters(1).Size = 20

                .Prepare()
            End With
        Catch err As SqlServerCe.SqlCeException
            PrikaziCEGreska(err)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ' Kolic se smeta 1:1 za da ja smeni sostojbata vo zavisnost od sifra_art
    Public Shared Function AzurirajZaliha(ByVal sqlTransCE As SqlServerCE.SqlCeTransaction, ByVal wSifOe As String, ByVal wSifArt As String, ByVal wKolic As Decimal) As Boolean
        ' Adds wKolic to the current Sostojba inside the database: a stored 10 with wKolic -3
        ' becomes 7, and a positive wKolic raises it. The command joins sqlTransCE when one is
        ' given, so the change commits or rolls back with the caller's other work; with Nothing it
        ' runs on its own. Only SqlCeException is caught, so other errors reach the caller.
        Dim cmd As New SqlServerCe.SqlCeCommand
        Dim DaNe As Boolean = False

        With cmd
            .Connection = cn
            .CommandType = CommandType.Text
            If sqlTransCE IsNot Nothing Then
                .Transaction = sqlTransCE
            End If
            .CommandText = "Update eKatart set Sostojba = Sostojba + ? Where Sifra_Art = ? "
            .Parameters.Clear()

            ' Add(name, value) infers each parameter type from the Decimal and String arguments,
            ' so no sizes are set here.
            .Parameters.Add("Kolic", wKolic)
            .Parameters.Add("Sifra_Art", wSifArt)

            Try
                .ExecuteNonQuery()
                DaNe = True
            Catch err As SqlServerCe.SqlCeException
                MessageBox.Show(err.Message)
            End Try
            .Dispose()
        End With

        Return DaNe
    End Function

    ''' <summary>
    ''' Looks up the first eKatart row whose Nom equals the given text and returns its Sifra_Art
    ''' through SifraArt. A blank or whitespace-only Nom returns False without querying, and no
    ''' match leaves SifraArt unchanged. The query has no ORDER BY, so when several rows share a
    ''' Nom, the text does not fix which one is returned.
    ''' </summary>
    Private Shared Function ZemiPrvArtiklOdKatartSoNom(ByVal Nom As String, ByRef SifraArt As String) As Boolean
        Dim DaNe As Boolean = False, DaNe2 As Boolean

        If Nom.Trim = "" Then
            DaNe2 = False
        Else
            DaNe = False

            Dim cmd As New SqlServerCe.SqlCeCommand
            Dim rdr As SqlServerCe.SqlCeDataReader

            With cmd
                .Connection = cn
                .CommandType = CommandType.Text
                .CommandText = "Select * From eKatart Where Nom = ?"
                .Parameters.Clear()
                .Parameters.Add("Nom", Nom)
                Try
                    rdr = cmd.ExecuteReader
                    If rdr.Read Then
                        SifraArt = ObjVoStr(rdr.Item("Sifra_Art"))
                        DaNe = True
                    End If
                    rdr.Close()
                Catch err As SqlServerCe.SqlCeException
                    PrikaziCEGreska(err)
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
                .Dispose()
            End With

            DaNe2 = DaNe
        End If

        Return DaNe2
    End Function

    ''' <summary>
    ''' Resolves a Nom to an article code in two steps: eKatart's Nom column first, then
    ''' BazaABarKodCE.ZemiStr with the same text, taking Sifra_Art from the ABarPolinja it fills.
    ''' The first source that succeeds wins, so a Nom present in both returns the eKatart code. A
    ''' blank Nom gives False, and Nothing raises an error at Trim.
    ''' </summary>
    Public Shared Function ZemiPrvArtiklSoNom(ByVal Nom As String, ByRef SifraArt As String) As Boolean
        Dim ABarArt As New BazaABarKodCE.ABarPolinja
        Dim DaNe As Boolean

        If Nom.Trim = "" Then
            DaNe = False
        Else
            If ZemiPrvArtiklOdKatartSoNom(Nom, SifraArt) Then
                DaNe = True
            Else
                If BazaABarKodCE.ZemiStr(Nom, ABarArt) Then
                    SifraArt = ABarArt.Sifra_Art
                    DaNe = True
                Else
                    DaNe = False
                End If
            End If
        End If
        Return DaNe
    End Function

#Region " Vnes Reden BROJ"
    ''' <summary>
    ''' Prepared setter for Reden_Broj, the number ZemiLista filters on and sorts by.
    ''' </summary>
    Private Shared Sub PodgotviVnesiRbrLista()
        If cmdVnesiRbrLista IsNot Nothing Then Exit Sub

        cmdVnesiRbrLista = New SqlServerCe.SqlCeCommand
        Try
            With cmdVnesiRbrLista
                .Connection = cn
                .CommandType = Data.CommandType.Text
                .CommandText = "Update eKatart SET Reden_Broj=? WHERE Sifra_Art=?"

                .Parameters.Clear()
                .Parameters.Add("Reden_Broj", SqlDbType.Int)
                .Parameters.Add("Sifra_Art", SqlDbType.NVarChar, 20)

                .Prepare()
            End With
        Catch err As SqlServerCe.SqlCeException
            PrikaziCEGreska(err)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores Reden_Broj for one article. A value of 0 or below keeps the article out of ZemiLista,
    ''' and a positive one places it by ascending number.
    ''' </summary>
    Public Shared Function VnesiRbrLista(ByVal Sifra_Art As String, ByVal Reden_Broj As Integer) As Boolean
        Dim DaNe As Boolean = False
        PodgotviVnesiRbrLista()

        With cmdVnesiRbrLista
            .Parameters(0).Value = Reden_Broj
            .Parameters(1).Value = Sifra_Art

            Try
                .ExecuteNonQuery()
                DaNe = True
            Catch err As SqlServerCe.SqlCeException
                MessageBox.Show(err.Message, "Vnes rbr za art. " & Sifra_Art)
                PrikaziCEGreska(err)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End With

        Return DaNe
    End Function
#End Region

#Region " Vnes Podelba za Artikl"
    ''' <summary>
    ''' Prepared setter for Sifra_Podelba, the column the assortment queries join to
    ''' ePodelbiArt.Sifra and match by prefix.
    ''' </summary>
    Private Shared Sub PodgotviVnesiPodelba()
        If cmdVnesiPodelba IsNot Nothing Then Exit Sub

        cmdVnesiPodelba = New SqlServerCe.SqlCeCommand
        Try
            With cmdVnesiPodelba
                .Connection = cn
                .CommandType = Data.CommandType.Text
                .CommandText = "Update eKatart SET Sifra_Podelba=? WHERE Sifra_Art=?"

                .Parameters.Clear()
                .Parameters.Add("Sifra_Podelba", SqlDbType.NVarChar, 20)
                .Parameters.Add("Sifra_Art", SqlDbType.NVarChar, 20)

                .Prepare()
            End With
        Catch err As SqlServerCe.SqlCeException
            PrikaziCEGreska(err)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets a new Sifra_Podelba for one article. No ePodelbiArt check happens here, and an article
    ''' whose code has no matching Sifra drops out of ZemiCelAsortPoPodel and ZemiAsortPo1Podel.
    ''' </summary>
    Public Shared Function VnesiPodelba(ByVal Sifra_Art As String, ByVal Sifra_Podelba As String) As Boolean
        Dim DaNe As Boolean = False
        PodgotviVnesiPodelba()

        With cmdVnesiPodelba
            .Parameters(0).Value = Sifra_Podelba
            .Parameters(1).Value = Sifra_Art

            Try
                .ExecuteNonQuery()
                DaNe = True
            Catch err As SqlServerCe.SqlCeException
                MessageBox.Show(err.Message, "Vnes podelba za art. " & Sifra_Art)
                PrikaziCEGreska(err)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End With

        Return DaNe
    End Function
#End Region
End Class
