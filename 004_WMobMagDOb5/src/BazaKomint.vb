' Looks up customer records in the Komint table of a SQL Server database, either one record at a
' time through stored procedures or as a name-filtered list through a parameterised SELECT. The
' lookup methods take an optional open connection. When it is Nothing, the method opens its own
' through KonektirajSeServer, calls ResetKonekcijaSQL after a failure and ZatvoriServerSQL at the
' end. A connection supplied by the caller is used as is and is not closed here. The three public
' list overloads all funnel into one private ZemiStr, which either fills a DataSet or fills a
' KomPolinja array row by row through DodeliPolinja. NajdiKomint and the ZemiStr methods catch
' their errors and show them in a message box instead of throwing.
Imports System.Data.SqlClient
Public Class BazaKomint
    ''' <summary>
    ''' Name of the DataTable that the DataSet path fills, so callers reading results out of
    ''' VoDataSet must look under this same name.
    ''' </summary>
    Public Shared ImeTabelaVoDataSet As String = "sKomint"

    ''' <summary>
    ''' Holds one customer record copied from the database. ZemiStr by code sets thirteen of these
    ''' fields and DodeliPolinja sets nine, so the remaining fields keep whatever values they
    ''' already had.
    ''' </summary>
    Structure KomPolinja
        Dim Sifra_Kup As String
        Dim ImeKup As String
        Dim Adresa As String
        Dim Smesto As String
        Dim Posta As String
        Dim Telefon As String
        Dim TelMobil As String
        Dim Kontakt As String
        Dim SaldoVk As Decimal
        Dim SaldoDosp As Decimal
        Dim Aktiven As String
        Dim TipKup As String
        Dim Sifra_Grad As Integer
        Dim KDrugo1 As Integer
        Dim KDrugo2 As Integer
        Dim KDrugo3 As Integer
        Dim BrProdMesta As Integer
        Dim BrAktProdMesta As Integer
        Dim DirDistr As String
        Dim ZemaOd As String
        Dim ImaPromena As String
        Dim KojaCena As String
        Dim MozeIsporaka As String
        Dim Rok_Dosp As Integer
        Dim Uces As Decimal
        Dim Kasa As Decimal
        Dim Limit As Decimal
        Dim m2 As Integer
        Dim Sifra_Tip As Integer
        Dim Sifra_Vpj As Integer
        Dim Uces_Kol As Decimal
        Dim Rok_Dobav As Integer
        Dim PriemPoNar As String
        Dim Priv_Lice As String
    End Structure

    Public Shared Function NajdiKomint(ByVal cnSpremna As SqlConnection, ByVal BarajStr As String, ByRef wIme As String, _
                                      ByRef wPorakaGreska As String, _
                                      ByRef wSifra_Kup As String, _
                                      ByVal OpcDrziKonekcija As Boolean) As Boolean
        Dim cn As SqlConnection
        Dim cm As SqlCommand
        Dim StrProc As String
        Dim StrNacin As String
        Dim StrGlNacin As String
        Dim Uspeh As Boolean = False


        StrProc = "sp_lkpSleden"
        StrNacin = "TOCEN"
        StrGlNacin = "@Sifra"
        ' Blank or all-space input returns False before any connection is opened.
        If BarajStr.Trim = "" Then Return False

        If cnSpremna Is Nothing Then
            If KonektirajSeServer(cn, OpcDrziKonekcija) = False Then Return False
        Else
            cn = cnSpremna
        End If

        ' For example, "123" takes the code branch and is passed through SrediSifra with width 6,
        ' the same size as the Char(6) @SlednaSifra output, while "Ana" switches to
        ' sp_lkpSleden_Ime.
        If IsNumeric(BarajStr) Then
            BarajStr = SrediSifra(BarajStr.Trim, 6)
        Else
            StrProc = "sp_lkpSleden_Ime"
            StrNacin = "SledenEdnakov"
            StrGlNacin = "@Ime"
        End If

        cm = New SqlCommand
        Try
            With cm
                .CommandType = CommandType.StoredProcedure
                .CommandText = StrProc
                .Connection = cn
                .Parameters.Clear()
                .Parameters.Add(New SqlParameter(StrGlNacin, BarajStr))
                .Parameters.Add(New SqlParameter("@Tabela", "Komint"))
                .Parameters.Add(New SqlParameter("@Nacin", StrNacin))

                .Parameters.Add(New SqlParameter("@SlednaSifra", SqlDbType.Char, 6)) 'output parametar
                .Parameters("@SlednaSifra").Direction = ParameterDirection.Output
                .Parameters("@SlednaSifra").Value = ""
                .Parameters.Add(New SqlParameter("@SlednoIme", SqlDbType.Char, 70)) 'output parametar
                .Parameters("@SlednoIme").Direction = ParameterDirection.Output
                .Parameters("@SlednoIme").Value = ""
                .Parameters.Add(New SqlParameter("@SlednoIme2", SqlDbType.Char, 70)) 'output parametar
                .Parameters("@SlednoIme2").Direction = ParameterDirection.Output
                .Parameters("@SlednoIme2").Value = ""
                .Parameters.Add(New SqlParameter("@Greska", SqlDbType.Int))
                ' The procedure's RETURN value arrives in this parameter, and 0 is the only value
                ' treated as a hit.
                .Parameters("@Greska").Direction = ParameterDirection.ReturnValue

                .ExecuteNonQuery()
                If Convert.ToInt64(.Parameters("@Greska").Value) = 0 Then
                    wSifra_Kup = Convert.ToString(.Parameters("@SlednaSifra").Value).Trim
                    wIme = Convert.ToString(.Parameters("@SlednoIme").Value).Trim
                End If
            End With
            Uspeh = True
        Catch ex As Exception
            Dim PStr As String = "Greska -- NajdiKomint " & ex.Message
            wPorakaGreska = wPorakaGreska & PStr
            MsgBox(PStr)
            Uspeh = False
            ' Only a connection this method opened itself is reset; a caller's connection is left
            ' for the caller to deal with.
            If cnSpremna Is Nothing Then
                ResetKonekcijaSQL()
            End If
        End Try
        ' Runs after both success and failure, closes only a connection opened here, and passes
        ' OpcDrziKonekcija through to ZatvoriServerSQL.
        If cnSpremna Is Nothing Then
            ZatvoriServerSQL(False, OpcDrziKonekcija)
        End If

        Return Uspeh
    End Function


    ''' <summary>
    ''' Loads one customer into KomSite from sp_lkpSleden_Komint, or from sp_lkpSleden_Ime_Komint
    ''' when PoIme is True. Unlike NajdiKomint, it does not check the procedure's return value, so
    ''' KomSite is overwritten with whatever the outputs hold. The result is True whenever no
    ''' exception occurred.
    ''' </summary>
    Public Shared Function ZemiStr(ByVal SifKup As String, ByVal PoIme As Boolean, ByRef KomSite As KomPolinja, ByVal cnSpremna As SqlConnection, ByVal OpcDrziKonekcija As Boolean) As Boolean
        Dim cn As SqlConnection
        Dim cm As SqlCommand
        Dim StrProc As String
        Dim StrNacin As String
        Dim StrGlNacin As String
        Dim Uspeh As Boolean = False

        cm = New SqlCommand

        StrProc = "sp_lkpSleden_Komint"
        StrGlNacin = "@Sifra"
        StrNacin = "TOCEN"

        If cnSpremna Is Nothing Then
            If KonektirajSeServer(cn, OpcDrziKonekcija) = False Then Return False
        Else
            cn = cnSpremna
        End If
        If PoIme = True Then
            StrProc = "sp_lkpSleden_Ime_Komint"
            StrGlNacin = "@Ime"
            StrNacin = "SledenEdnakov"
        End If
        Try
            With cm
                .CommandType = CommandType.StoredProcedure
                .CommandText = StrProc
                .Connection = cn
                .Parameters.Clear()
                .Parameters.Add(New SqlParameter(StrGlNacin, SifKup))
                .Parameters.Add(New SqlParameter("@Tabela", "KOMINT"))
                .Parameters.Add(New SqlParameter("@Nacin", StrNacin))
                ' @AlfaMoze is sent only on the code path; the name procedure receives no such
                ' parameter.
                If PoIme = False Then .Parameters.Add(New SqlParameter("@AlfaMoze", "N"))

                .Parameters.Add(New SqlParameter("@SlednaSifra", SqlDbType.Char, 6)) 'output parametar
                .Parameters("@SlednaSifra").Direction = ParameterDirection.Output
                .Parameters("@SlednaSifra").Value = ""
                .Parameters.Add(New SqlParameter("@SlednoIme", SqlDbType.Char, 70)) 'output parametar
                .Parameters("@SlednoIme").Direction = ParameterDirection.Output
                .Parameters("@SlednoIme").Value = ""
                .Parameters.Add(New SqlParameter("@SlednoIme2", SqlDbType.Char, 70)) 'output parametar
                .Parameters("@SlednoIme2").Direction = ParameterDirection.Output
                .Parameters("@SlednoIme2").Value = ""
                .Parameters.Add(New SqlParameter("@Rok_Dobav", SqlDbType.SmallInt)) 'output parametar
                .Parameters("@Rok_Dobav").Direction = ParameterDirection.Output
                .Parameters("@Rok_Dobav").Value = 0
                .Parameters.Add(New SqlParameter("@PriemPoNar", SqlDbType.Char, 1)) 'output parametar
                .Parameters("@PriemPoNar").Direction = ParameterDirection.Output
                .Parameters("@PriemPoNar").Value = ""
                .Parameters.Add(New SqlParameter("@Priv_Lice", SqlDbType.Char, 1)) 'output parametar
                .Parameters("@Priv_Lice").Direction = ParameterDirection.Output
                .Parameters("@Priv_Lice").Value = ""

                .Parameters.Add(New SqlParameter("@Greska", SqlDbType.Int))
                .Parameters("@Greska").Direction = ParameterDirection.ReturnValue

                .ExecuteNonQuery()
                Dim SlednaSifra As String = Convert.ToString(.Parameters("@SlednaSifra").Value).Trim
                Dim SlednoIme As String = Convert.ToString(.Parameters("@SlednoIme").Value).Trim
                Dim SlednoIme2 As String = ObjVoStr(.Parameters("@SlednoIme2").Value).Trim

                ' Adresa takes the second name output. The place, phone, contact and balance
                ' fields are blanked or zeroed because no output carries them. Struct fields not
                ' assigned here keep the caller's earlier values, since KomSite is ByRef.
                KomSite.Sifra_Kup = SlednaSifra
                KomSite.ImeKup = SlednoIme
                KomSite.Adresa = SlednoIme2
                KomSite.Smesto = ""
                KomSite.Posta = ""
                KomSite.Telefon = ""
                KomSite.TelMobil = ""
                KomSite.Kontakt = ""
                KomSite.SaldoVk = 0
                KomSite.SaldoDosp = 0
                KomSite.Rok_Dobav = ObjVoInt(cm.Parameters("@Rok_Dobav").Value)
                KomSite.PriemPoNar = ObjVoStr(cm.Parameters("@PriemPoNar").Value).Trim
                KomSite.Priv_Lice = ObjVoStr(cm.Parameters("@Priv_Lice").Value).Trim
            End With
            Uspeh = True
        Catch ex As SqlException
            ' Database errors and other exceptions are handled the same way: a message box, a
            ' reset of a self-opened connection, and a False result.
            MessageBox.Show(ex.Message)
            If cnSpremna Is Nothing Then
                ResetKonekcijaSQL()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            If cnSpremna Is Nothing Then
                ResetKonekcijaSQL()
            End If
        End Try
        If cnSpremna Is Nothing Then
            ZatvoriServerSQL(False, OpcDrziKonekcija)
        End If

        Return Uspeh
    End Function

    ''' <summary>
    ''' DataSet overload that always asks for full rows (Skrateno False).
    ''' </summary>
    Public Shared Function ZemiStr(ByVal ImeKupPoc As String, ByVal OdPocetok As Boolean, ByVal MaxZapisi As Integer, ByVal VoDataSet As System.Data.DataSet, ByVal cnSpremna As SqlConnection, ByVal OpcDrziKonekcija As Boolean) As Int32
        Return ZemiStr(True, ImeKupPoc, OdPocetok, MaxZapisi, Nothing, VoDataSet, False, cnSpremna, OpcDrziKonekcija)
    End Function

    ''' <summary>
    ''' Array overload that always asks for full rows, because DodeliPolinja reads columns by their
    ''' table names, and the shortened query drops or renames them.
    ''' </summary>
    Public Shared Function ZemiStr(ByVal ImeKupPoc As String, ByVal OdPocetok As Boolean, ByVal MaxZapisi As Integer, ByRef KomSiteNiza() As KomPolinja, ByVal cnSpremna As SqlConnection, ByVal OpcDrziKonekcija As Boolean) As Int32
        Return ZemiStr(False, ImeKupPoc, OdPocetok, MaxZapisi, KomSiteNiza, Nothing, False, cnSpremna, OpcDrziKonekcija)
    End Function

    ''' <summary>
    ''' DataSet overload that lets the caller choose the shortened column set.
    ''' </summary>
    Public Shared Function ZemiStr(ByVal ImeKupPoc As String, ByVal OdPocetok As Boolean, ByVal MaxZapisi As Integer, ByVal VoDataSet As System.Data.DataSet, ByVal Skrateno As Boolean, ByVal cnSpremna As SqlConnection, ByVal OpcDrziKonekcija As Boolean) As Int32
        Return ZemiStr(True, ImeKupPoc, OdPocetok, MaxZapisi, Nothing, VoDataSet, Skrateno, cnSpremna, OpcDrziKonekcija)
    End Function

    ''' <summary>
    ''' Shared worker for the list overloads. It builds a LIKE pattern from ImeKupPoc, may restrict
    ''' codes, may add a second pattern from AdjNasiBukvi_Z_S_C, sorts by ImeKup, and sends the rows
    ''' either to VoDataSet or to KomSiteNiza. The result is the last array index filled, so 3 rows
    ''' give 2 and no rows give -1, and any error gives -1. On the DataSet path PLista is never
    ''' changed, so that path returns -1 even when rows were loaded.
    ''' </summary>
    Private Shared Function ZemiStr(ByVal VratiVoDataSet As Boolean, ByVal ImeKupPoc As String, ByVal OdPocetok As Boolean, ByVal MaxZapisi As Integer, ByRef KomSiteNiza() As KomPolinja, ByRef VoDataSet As System.Data.DataSet, ByVal Skrateno As Boolean, ByVal cnSpremna As SqlConnection, ByVal OpcDrziKonekcija As Boolean) As Int32
        Dim cn As SqlConnection
        Dim StrTocenIme As String
        Dim NasiBukviNovi As String
        Dim StrUslovMagacin As String
        Dim PLista As Integer = -1
        Dim cm As New SqlClient.SqlCommand

        If cnSpremna Is Nothing Then
            If KonektirajSeServer(cn, OpcDrziKonekcija) = False Then Return -1
        Else
            cn = cnSpremna
        End If

        Try
            With cm
                .Connection = cn
                .CommandType = CommandType.Text
                ' OdPocetok True gives a prefix match ("ana" becomes "ana%"), and False gives a
                ' contains match ("%ana%"). Any % or _ inside ImeKupPoc still acts as a wildcard,
                ' because it becomes part of the pattern value.
                If OdPocetok = True Then
                    StrTocenIme = ImeKupPoc & "%"
                Else
                    StrTocenIme = "%" & ImeKupPoc & "%"
                End If
                ' When ElkSme is "D", only codes starting with 00, 08 or 09 qualify. Otherwise the
                ' always-true (1 = 1) keeps the WHERE clause valid, so the following "and" can be
                ' appended in both cases.
                If ElkSme = "D" Then
                    StrUslovMagacin = " (sifra_kup like '00%' or sifra_kup like '08%' or sifra_kup like '09%') "
                Else
                    StrUslovMagacin = " (1 = 1) "
                End If
                ' When AdjNasiBukvi_Z_S_C returns True, its output becomes a second pattern with
                ' the same wildcards, and a row matching either pattern is returned.
                If AdjNasiBukvi_Z_S_C(ImeKupPoc, NasiBukviNovi) Then
                    If OdPocetok Then
                        NasiBukviNovi = NasiBukviNovi & "%"
                    Else
                        NasiBukviNovi = "%" & NasiBukviNovi & "%"
                    End If
                    ' The shortened query returns only the code plus the lower-cased name, address
                    ' and place, under the ...Mali aliases.
                    If Skrateno = True Then
                        .CommandText = "Select Sifra_Kup, lower(ImeKup) as ImeKupMali, lower(Adresa) as AdresaMali, lower(SMesto) as SMestoMali From Komint Where " & StrUslovMagacin & " and (ImeKup like @TocenIme or ImeKup like @NasiBukvi) order by imekup"
                    Else
                        .CommandText = "Select * From Komint eK Where " & StrUslovMagacin & " and (ImeKup like @TocenIme or ImeKup like @NasiBukvi) order by imekup"
                    End If
                Else
                    If Skrateno = True Then
                        .CommandText = "Select Sifra_Kup, lower(ImeKup) as ImeKupMali, lower(Adresa) as AdresaMali, lower(SMesto) as SMestoMali From Komint Where " & StrUslovMagacin & " and (ImeKup like @TocenIme) order by imekup"
                    Else
                        .CommandText = "Select * From Komint eK Where " & StrUslovMagacin & " and (ImeKup like @TocenIme) order by imekup"
                    End If
                End If

                .Parameters.Clear()
                .Parameters.Add(New SqlParameter("@TocenIme", StrTocenIme))
                ' @NasiBukvi is added only if the helper set NasiBukviNovi; the local starts as
                ' Nothing.
                If NasiBukviNovi IsNot Nothing Then .Parameters.Add(New SqlParameter("@NasiBukvi", NasiBukviNovi))
                If VratiVoDataSet = True Then
                    Dim daNesto As New SqlClient.SqlDataAdapter
                    daNesto.SelectCommand = cm
                    ' Fill adds rows to the table named by ImeTabelaVoDataSet, creating it if
                    ' absent, so a repeated call adds to rows already there unless the caller
                    ' clears them.
                    daNesto.Fill(VoDataSet, ImeTabelaVoDataSet)
                Else
                    Dim drPom As SqlClient.SqlDataReader
                    drPom = cm.ExecuteReader
                    PLista = -1
                    While drPom.Read = True
                        PLista = PLista + 1
                        ' The array grows by one element per row, so after the loop its upper
                        ' bound equals PLista. With no rows, the caller's array is left as passed
                        ' in.
                        ReDim Preserve KomSiteNiza(PLista)
                        DodeliPolinja(KomSiteNiza(PLista), drPom)
                    End While
                    drPom.Close()
                End If
            End With
        Catch ex As SqlException
            PLista = -1
            MessageBox.Show(ex.Message)
            If cnSpremna Is Nothing Then
                ResetKonekcijaSQL()
            End If
        Catch ex As Exception
            PLista = -1
            MessageBox.Show(ex.Message)
            If cnSpremna Is Nothing Then
                ResetKonekcijaSQL()
            End If
        End Try
        If cnSpremna Is Nothing Then
            ZatvoriServerSQL(False, OpcDrziKonekcija)
        End If

        Return PLista
    End Function


    ''' <summary>
    ''' Copies nine columns by name from the reader's current row, so it needs full SELECT * rows.
    ''' Text columns go through Convert.ToString, which turns a database null into an empty string
    ''' before Trim. Rok_Dobav and the two one-letter flags go through ObjVoInt and ObjVoStr.
    ''' </summary>
    Private Shared Sub DodeliPolinja(ByRef KomSite As KomPolinja, ByVal SqlRead As SqlClient.SqlDataReader)
        KomSite.Sifra_Kup = ObjVoStr(SqlRead("Sifra_Kup")).Trim
        KomSite.ImeKup = Convert.ToString(SqlRead("ImeKup")).Trim
        KomSite.Adresa = Convert.ToString(SqlRead("Adresa")).Trim
        KomSite.Smesto = Convert.ToString(SqlRead("Smesto")).Trim
        KomSite.Posta = Convert.ToString(SqlRead("Posta")).Trim
        KomSite.Telefon = Convert.ToString(SqlRead("Telefon")).Trim
        KomSite.Rok_Dobav = ObjVoInt(SqlRead("Rok_Dobav"))
        KomSite.PriemPoNar = ObjVoStr(SqlRead("PriemPoNar")).Trim
        KomSite.Priv_Lice = ObjVoStr(SqlRead("Priv_Lice")).Trim
    End Sub

    Public Shared Function DozvKomintVoPeriod(ByVal Sifra_Kup As String, ByVal OpcDrziKonekcija As Boolean) As Boolean
        Dim cm As New SqlClient.SqlCommand
        Dim cn As SqlConnection
        Dim StrDozvolKup As String = "D"

        If KonektirajSeServer(cn, OpcDrziKonekcija) = False Then Return False
        Try
            With cm
                .Connection = cn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "sp_DaliDozvKupPer"
                .Parameters.Clear()

                .Parameters.Add(New SqlParameter("@Sifra_Kup", Sifra_Kup))
                .Parameters.Add(New SqlParameter("@Dozvolen", SqlDbType.Char, 1)) 'output parametar
                .Parameters("@Dozvolen").Direction = ParameterDirection.Output
                .Parameters("@Dozvolen").Value = ""
                .ExecuteNonQuery()
                ' The output is not trimmed, so the test below compares the raw one-character
                ' value.
                StrDozvolKup = ObjVoStr(.Parameters("@Dozvolen").Value)
            End With
        Catch ex As Exception
        End Try

        If StrDozvolKup = "N" Then
            Return False
        Else
            Return True
        End If
    End Function

End Class
