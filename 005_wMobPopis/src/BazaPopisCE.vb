' Reads and writes the ePopis table through SQL Server Compact, where each row is keyed by the
' pair Sifra_Oe and Broj_Lista and also carries a PopisId. Each cached command sits in a shared
' field. Its Podgotvi routine builds and prepares it on first use, and later calls reuse it with
' fresh parameter values. CmdInicSite disposes them all so they are rebuilt on next use. Reader
' rows are copied into the PopisPolinja structure by DodeliPolinja, and errors are reported
' through PrikaziCEGreska or a message box while the return value signals failure. BrisiPreneseni
' relies on TabelaMaxBr to build the scratch table PomPopis first and drops that table itself
' afterwards.
Partial Public Class BazaPopisCE

    ''' <summary>
    ''' Holds the seven columns of one ePopis row; DodeliPolinja fills it from a reader, and
    ''' ZacuvajPopis and IzmeniPopis bind its fields by position to the ? placeholders.
    ''' </summary>
    Public Structure PopisPolinja
        Public Sifra_Oe As Int32
        Public Broj_Lista As Int32
        Public Datum As DateTime
        Public Opis As String
        Public Br_Pec As Int32
        Public Prenesen As String
        Public PopisId As Integer
    End Structure

    ''' <summary>
    ''' DataTable name used when the DataSet overload of ZemiStr fills a caller's DataSet; callers
    ''' must look the table up under this same name.
    ''' </summary>
    Public Shared ImeTabelaVoDataSet As String = "ePopis"

    ''' <summary>
    ''' Each command stays Nothing until its Podgotvi routine first runs, then is reused for every
    ''' later call, so it keeps the connection cn held at the time it was built.
    ''' </summary>
    Public Shared cmdSledenId As SqlServerCe.SqlCeCommand
    Public Shared cmdZemiStrEden As SqlServerCe.SqlCeCommand
    Public Shared cmdZemiPoslNepraten As SqlServerCe.SqlCeCommand
    Public Shared cmdZemiStrNiza As SqlServerCe.SqlCeCommand
    Public Shared cmdZemiStrNizaDok As SqlServerCe.SqlCeCommand
    Public Shared cmdZacuvajPopis As SqlServerCe.SqlCeCommand
    Public Shared cmdIzmeniPopis As SqlServerCe.SqlCeCommand
    Public Shared cmdBrisiPopis As SqlServerCe.SqlCeCommand
    Public Shared cmdPreglNaDok As SqlServerCe.SqlCeCommand

    ''' <summary>
    ''' Disposes every cached command and sets it back to Nothing, so the next call to any public
    ''' method builds and prepares it again against the current cn; it then calls CmdInicSiteDrugi.
    ''' </summary>
    Public Shared Sub CmdInicSite()
        If cmdSledenId IsNot Nothing Then cmdSledenId.Dispose()
        cmdSledenId = Nothing
        If cmdZemiStrEden IsNot Nothing Then cmdZemiStrEden.Dispose()
        cmdZemiStrEden = Nothing
        If cmdZemiStrNiza IsNot Nothing Then cmdZemiStrNiza.Dispose()
        cmdZemiStrNiza = Nothing
        If cmdZemiStrNizaDok IsNot Nothing Then cmdZemiStrNizaDok.Dispose()
        cmdZemiStrNizaDok = Nothing
        If cmdZacuvajPopis IsNot Nothing Then cmdZacuvajPopis.Dispose()
        cmdZacuvajPopis = Nothing
        If cmdIzmeniPopis IsNot Nothing Then cmdIzmeniPopis.Dispose()
        cmdIzmeniPopis = Nothing
        If cmdBrisiPopis IsNot Nothing Then cmdBrisiPopis.Dispose()
        cmdBrisiPopis = Nothing
        If cmdPreglNaDok IsNot Nothing Then cmdPreglNaDok.Dispose()
        cmdPreglNaDok = Nothing
        If cmdZemiPoslNepraten IsNot Nothing Then cmdZemiPoslNepraten.Dispose()
        cmdZemiPoslNepraten = Nothing
        CmdInicSiteDrugi()

    End Sub

    Private Shared Sub PodgotviSledenId()
        ' Early exit makes preparation happen once per command lifetime; only CmdInicSite makes it
        ' run again.
        If Not cmdSledenId Is Nothing Then Exit Sub
        cmdSledenId = New SqlServerCe.SqlCeCommand
        Try
            With cmdSledenId
                .Connection = cn
                .CommandType = CommandType.Text
                ' MAX over a table with no rows yields NULL rather than no row, which SledenId
                ' handles as the start of numbering.
                .CommandText = "Select Max(PopisId) MaxPopisId From ePopis"
                .Parameters.Clear()
                .Prepare()
            End With
        Catch SqlExc As SqlServerCe.SqlCeException
            PrikaziCEGreska(SqlExc)
        Catch Exc As Exception
            MessageBox.Show(Exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Computes the next PopisId as the highest stored one plus one: with a maximum of 41 it
    ''' returns 42, and an empty table or a maximum of zero or below gives 1. It returns -1 only
    ''' when the query throws. Nothing is written here, so the same number keeps coming back until a
    ''' row with it is inserted.
    ''' </summary>
    Public Shared Function SledenId() As Integer
        SledenId = -1
        PodgotviSledenId()
        Try
            ' SingleRow fits because the aggregate query returns exactly one row.
            Dim SqlRead As SqlServerCe.SqlCeDataReader = cmdSledenId.ExecuteReader(CommandBehavior.SingleRow)
            Dim MaxPopisId As Int32
            If SqlRead.Read Then
                MaxPopisId = ObjVoInt(SqlRead("MaxPopisId"))
                If MaxPopisId <= 0 Then
                    SledenId = 1
                Else
                    SledenId = MaxPopisId + 1
                End If
            Else
                SledenId = 1
            End If
            ' The reader is closed only on success; on an exception control jumps past this line.
            SqlRead.Close()
        Catch SqlExc As SqlServerCe.SqlCeException
            PrikaziCEGreska(SqlExc)
        Catch Exc As Exception
            MessageBox.Show(Exc.Message)
        End Try
        Return SledenId
    End Function

#Region "Zemi PopisStavki"

    Private Shared Sub PodgotviZemiStrEden()
        If Not cmdZemiStrEden Is Nothing Then Exit Sub
        cmdZemiStrEden = New SqlServerCe.SqlCeCommand
        Try
            With cmdZemiStrEden
                .Connection = cn
                .CommandType = CommandType.Text
                ' SQL Server Compact binds ? placeholders by position, so Sifra_Oe must stay the
                ' first parameter and Broj_Lista the second.
                .CommandText = "Select Sifra_Oe, Broj_Lista, Datum, Opis, Br_Pec, Prenesen, " & _
                            "PopisId From ePopis Where Sifra_Oe=? and Broj_Lista=? "
                .Parameters.Clear()
                .Parameters.Add(New SqlServerCe.SqlCeParameter("Sifra_Oe", SqlDbType.SmallInt))
                .Parameters.Add(New SqlServerCe.SqlCeParameter("Broj_Lista", SqlDbType.Int))
                .Prepare()
            End With
        Catch SqlExc As SqlServerCe.SqlCeException
            PrikaziCEGreska(SqlExc)
        Catch Exc As Exception
            MessageBox.Show(Exc.Message)
        End Try
    End Sub

    Private Shared Sub PodgotviZemiStrNiza()
        If Not cmdZemiStrNiza Is Nothing Then Exit Sub
        cmdZemiStrNiza = New SqlServerCe.SqlCeCommand
        Try
            With cmdZemiStrNiza
                .Connection = cn
                .CommandType = CommandType.Text
                .CommandText = "Select Sifra_Oe, Broj_Lista, Datum, Opis, Br_Pec, Prenesen, " & _
                            "PopisId From ePopis Order By Broj_Lista DESC"
                .Parameters.Clear()
                .Prepare()
            End With
        Catch SqlExc As SqlServerCe.SqlCeException
            PrikaziCEGreska(SqlExc)
        Catch Exc As Exception
            MessageBox.Show(Exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Converts the two text keys with TxtVoInt, fills PopisSite from the first matching row and
    ''' returns True only when a row was found; when nothing matches or an error occurs, PopisSite
    ''' keeps whatever it held before.
    ''' </summary>
    Public Shared Function ZemiStr(ByVal Sif_Oe As String, ByVal Br_Lista As String, ByRef PopisSite As PopisPolinja) As Boolean
        ZemiStr = False
        PodgotviZemiStrEden()
        Try
            With cmdZemiStrEden
                .Parameters(0).Value = TxtVoInt(Sif_Oe)
                .Parameters(1).Value = TxtVoInt(Br_Lista)
                Dim SqlRead As SqlServerCe.SqlCeDataReader = .ExecuteReader
                If SqlRead.Read Then
                    DodeliPolinja(PopisSite, SqlRead)
                    ZemiStr = True
                End If
                SqlRead.Close()
            End With
        Catch SqlExc As SqlServerCe.SqlCeException
            PrikaziCEGreska(SqlExc)
        Catch Exc As Exception
            MessageBox.Show(Exc.Message)
        End Try
    End Function

    ''' <summary>
    ''' When VratiVoDataSet is True, an adapter fills VoDataSet under ImeTabelaVoDataSet, the array
    ''' is left alone and the result stays -1 even on success. Otherwise the array is rebuilt from
    ''' the reader and the result is the index of its last element, so three rows give 2. No rows
    ''' and an error both give -1.
    ''' </summary>
    Public Shared Function ZemiStr(ByVal VratiVoDataSet As Boolean, ByRef PopisSiteNiza() As PopisPolinja, _
      ByVal VoDataSet As DataSet) As Int32

        Dim Brojac As Int32 = -1
        PodgotviZemiStrNiza()
        With cmdZemiStrNiza
            Try
                If VratiVoDataSet Then
                    Dim DaZemiPS As SqlServerCe.SqlCeDataAdapter = New SqlServerCe.SqlCeDataAdapter
                    ' The adapter reuses the cached prepared select, so the query text lives only
                    ' in PodgotviZemiStrNiza.
                    DaZemiPS.SelectCommand = cmdZemiStrNiza
                    DaZemiPS.Fill(VoDataSet, ImeTabelaVoDataSet)
                Else
                    Dim SqlRead As SqlServerCe.SqlCeDataReader = .ExecuteReader
                    Brojac = -1
                    Do While SqlRead.Read
                        Brojac = Brojac + 1
                        ' ReDim Preserve grows the array by one element per row and keeps the
                        ' earlier elements; the first row creates a one-element array.
                        ReDim Preserve PopisSiteNiza(Brojac)
                        DodeliPolinja(PopisSiteNiza(Brojac), SqlRead)
                    Loop
                    SqlRead.Close()
                End If
            Catch SqlExc As SqlServerCe.SqlCeException
                Brojac = -1
                PrikaziCEGreska(SqlExc)
            Catch Exc As Exception
                Brojac = -1
                MessageBox.Show(Exc.Message)
            End Try

        End With
        Return Brojac
    End Function

    ''' <summary>
    ''' Columns are read by name, so the order in the SELECT does not matter, but every select
    ''' feeding this routine must return all seven names. Trim removes the trailing padding that
    ''' fixed-width columns such as the NChar Prenesen carry.
    ''' </summary>
    Private Shared Sub DodeliPolinja(ByRef PopisSite As PopisPolinja, ByVal SqlRead As SqlServerCe.SqlCeDataReader)
        With PopisSite
            .Sifra_Oe = ObjVoInt(SqlRead("Sifra_Oe"))
            .Broj_Lista = ObjVoInt(SqlRead("Broj_Lista"))
            .Datum = ObjVoDate(SqlRead("Datum"))
            .Opis = ObjVoStr(SqlRead("Opis")).Trim
            .Br_Pec = ObjVoInt(SqlRead("Br_Pec"))
            .Prenesen = ObjVoStr(SqlRead("Prenesen")).Trim
            .PopisId = ObjVoInt(SqlRead("PopisId"))
        End With
    End Sub

#End Region

#Region "ZacuvajPopis"

    Private Shared Sub PodgotviZacuvajPopis()
        If Not cmdZacuvajPopis Is Nothing Then Exit Sub
        cmdZacuvajPopis = New SqlServerCe.SqlCeCommand
        Try
            With cmdZacuvajPopis
                .Connection = cn
                .CommandType = CommandType.Text
                ' PopisId is not generated by the database here; the caller supplies it, for
                ' example from SledenId.
                .CommandText = "Insert ePopis " & _
                            "(Sifra_Oe, Broj_Lista, Datum, Opis, Br_Pec, Prenesen, PopisId) " & _
                            "Values(?,?,?,?,?,?,?) "
                .Parameters.Clear()
                ' Parameters are added in the same order as the column list, because the ?
                ' placeholders bind by position.
                .Parameters.Add(New SqlServerCe.SqlCeParameter("Sifra_Oe", SqlDbType.SmallInt))
                .Parameters.Add(New SqlServerCe.SqlCeParameter("Broj_Lista", SqlDbType.Int))
                .Parameters.Add(New SqlServerCe.SqlCeParameter("Datum", SqlDbType.DateTime))
                .Parameters.Add(New SqlServerCe.SqlCeParameter("Opis", SqlDbType.NVarChar, 50))
                .Parameters.Add(New SqlServerCe.SqlCeParameter("Br_Pec", SqlDbType.SmallInt))
                .Parameters.Add(New SqlServerCe.SqlCeParameter("Prenesen", SqlDbType.NChar, 1))
                .Parameters.Add(New SqlServerCe.SqlCeParameter("PopisId", SqlDbType.Int))
                .Prepare()
            End With
        Catch SqlExc As SqlServerCe.SqlCeException
            PrikaziCEGreska(SqlExc)
        Catch Exc As Exception
            MessageBox.Show(Exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Binds the structure fields by position and inserts one row; it returns True once
    ''' ExecuteNonQuery completes and False if the insert throws.
    ''' </summary>
    Public Shared Function ZacuvajPopis(ByVal PopisSite As PopisPolinja) As Boolean
        ZacuvajPopis = False
        PodgotviZacuvajPopis()
        With cmdZacuvajPopis
            .Parameters(0).Value = PopisSite.Sifra_Oe
            .Parameters(1).Value = PopisSite.Broj_Lista
            .Parameters(2).Value = PopisSite.Datum
            .Parameters(3).Value = PopisSite.Opis
            .Parameters(4).Value = PopisSite.Br_Pec
            .Parameters(5).Value = PopisSite.Prenesen
            .Parameters(6).Value = PopisSite.PopisId
            Try
                .ExecuteNonQuery()
                ZacuvajPopis = True
            Catch SqlExc As SqlServerCe.SqlCeException
                PrikaziCEGreska(SqlExc)
            Catch Exc As Exception
                MessageBox.Show(Exc.Message)
            End Try
        End With
    End Function

#End Region

#Region "Izmeni zaglavje"

    Private Shared Sub PodgotviIzmeniPopis()
        If Not cmdIzmeniPopis Is Nothing Then Exit Sub
        cmdIzmeniPopis = New SqlServerCe.SqlCeCommand
        Try
            With cmdIzmeniPopis
                .Connection = cn
                .CommandType = CommandType.Text
                ' The row is located by the key pair and every other column, including PopisId, is
                ' overwritten.
                .CommandText = "Update ePopis set Datum= ?, Opis= ?, Br_Pec= ?, Prenesen= ?, PopisId= ? Where Sifra_Oe = ? and Broj_Lista = ? "
                .Parameters.Clear()
                .Parameters.Add(New SqlServerCe.SqlCeParameter("Datum", SqlDbType.DateTime))
                .Parameters.Add(New SqlServerCe.SqlCeParameter("Opis", SqlDbType.NVarChar, 50))
                .Parameters.Add(New SqlServerCe.SqlCeParameter("Br_Pec", SqlDbType.SmallInt))
                .Parameters.Add(New SqlServerCe.SqlCeParameter("Prenesen", SqlDbType.NChar, 1))
                .Parameters.Add(New SqlServerCe.SqlCeParameter("PopisId", SqlDbType.Int))
                .Parameters.Add(New SqlServerCe.SqlCeParameter("Sifra_Oe", SqlDbType.SmallInt))
                .Parameters.Add(New SqlServerCe.SqlCeParameter("Broj_Lista", SqlDbType.Int))
                .Prepare()
            End With
        Catch SqlExc As SqlServerCe.SqlCeException
            PrikaziCEGreska(SqlExc)
        Catch Exc As Exception
            MessageBox.Show(Exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The WHERE values come from PopisSite.Sifra_Oe and PopisSite.Broj_Lista, so this method
    ''' cannot change a row's key. The result is True whenever the statement runs, even if no row
    ''' matched, because the affected-row count is not examined.
    ''' </summary>
    Public Shared Function IzmeniPopis(ByVal SifOe As String, ByVal BrojDok As String, _
                                        ByVal PopisSite As PopisPolinja) As Boolean
        IzmeniPopis = False
        PodgotviIzmeniPopis()
        With cmdIzmeniPopis
            .Parameters(0).Value = PopisSite.Datum
            .Parameters(1).Value = PopisSite.Opis
            .Parameters(2).Value = PopisSite.Br_Pec
            .Parameters(3).Value = PopisSite.Prenesen
            .Parameters(4).Value = PopisSite.PopisId
            .Parameters(5).Value = PopisSite.Sifra_Oe
            .Parameters(6).Value = PopisSite.Broj_Lista
            Try
                .ExecuteNonQuery()
                IzmeniPopis = True
            Catch SqlExc As SqlServerCe.SqlCeException
                PrikaziCEGreska(SqlExc)
            Catch Exc As Exception
                MessageBox.Show(Exc.Message)
            End Try
        End With
    End Function

#End Region

    Private Shared Sub PodgotviBrisiPopis()
        If Not cmdBrisiPopis Is Nothing Then Exit Sub
        cmdBrisiPopis = New SqlServerCe.SqlCeCommand
        Try
            With cmdBrisiPopis
                .Connection = cn
                .CommandType = CommandType.Text
                ' Removes the single row for one key pair; rows in other tables that share its
                ' PopisId are not touched by this statement.
                .CommandText = "Delete ePopis Where Sifra_Oe = ? and Broj_Lista = ? "
                .Parameters.Clear()
                .Parameters.Add(New SqlServerCe.SqlCeParameter("Sifra_Dok", SqlDbType.SmallInt))
                .Parameters.Add(New SqlServerCe.SqlCeParameter("Broj_Lista", SqlDbType.Int))
                .Prepare()
            End With
        Catch SqlExc As SqlServerCe.SqlCeException
            PrikaziCEGreska(SqlExc)
        Catch Exc As Exception
            MessageBox.Show(Exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes inside the caller's transaction, which the caller must commit or roll back. Because
    ''' the command is cached, the transaction stays attached until the next call assigns a new one.
    ''' </summary>
    Public Shared Function BrisiPopis(ByVal sqlTransCE As System.Data.SqlServerCe.SqlCeTransaction, _
         ByVal Sifra_Oe As String, ByVal Broj_Lista As String) As Boolean
        BrisiPopis = False
        PodgotviBrisiPopis()
        With cmdBrisiPopis
            .Transaction = sqlTransCE
            ' Keys arrive as text and are converted with TxtVoInt before binding, matching the
            ' other text-keyed methods.
            .Parameters(0).Value = TxtVoInt(Sifra_Oe)
            .Parameters(1).Value = TxtVoInt(Broj_Lista)
            Try
                .ExecuteNonQuery()
                BrisiPopis = True
            Catch SqlExc As SqlServerCe.SqlCeException
                PrikaziCEGreska(SqlExc)
            Catch Exc As Exception
                MessageBox.Show(Exc.Message)
            End Try
        End With
    End Function

    ''' <summary>
    ''' Empties ePopis with a throwaway command outside any transaction; the command is disposed on
    ''' both success and failure.
    ''' </summary>
    Public Shared Function BrisiSiteZapisi() As Boolean
        BrisiSiteZapisi = False
        Dim Cmd As SqlServerCe.SqlCeCommand = New SqlServerCe.SqlCeCommand
        With Cmd
            .Connection = cn
            .CommandType = CommandType.Text
            .CommandText = "DELETE FROM ePopis"
            .Parameters.Clear()
            Try
                .ExecuteNonQuery()
                BrisiSiteZapisi = True
            Catch SqlExc As SqlServerCe.SqlCeException
                PrikaziCEGreska(SqlExc)
            Catch Exc As Exception
                MessageBox.Show(Exc.Message)
            End Try
        End With
        Cmd.Dispose()
    End Function

    ''' <summary>
    ''' Kolku is set to 0 first, so it reads 0 whenever the count cannot be read; the result is True
    ''' once the count query has run.
    ''' </summary>
    Public Shared Function ImaZapisiKolku(ByRef Kolku As Integer) As Boolean
        ImaZapisiKolku = False
        Dim Cmd As SqlServerCe.SqlCeCommand = New SqlServerCe.SqlCeCommand
        Dim SqlRead As SqlServerCe.SqlCeDataReader
        Kolku = 0
        Try
            With Cmd
                .Connection = cn
                .CommandType = CommandType.Text
                .CommandText = "Select Count (*) from ePopis "
                .Parameters.Clear()
                SqlRead = Cmd.ExecuteReader()
                If SqlRead.Read Then
                    Kolku = ObjVoInt(SqlRead.Item(0))
                End If
                ImaZapisiKolku = True
                SqlRead.Close()
            End With
        Catch SqlExc As SqlServerCe.SqlCeException
            PrikaziCEGreska(SqlExc)
        Catch Exc As Exception
            ImaZapisiKolku = False
            MessageBox.Show(Exc.Message)
        End Try
        Cmd.Dispose()
    End Function

    ''' <summary>
    ''' Sets Prenesen on every row whose Broj_Lista equals BrLista, across all Sifra_Oe values. An
    ''' omitted or empty Prenesen becomes "D", the mark that BrisiPreneseni and ZemiPoslNepraten
    ''' test for, so OznaciPrenesen("12") marks every list 12 with D.
    ''' </summary>
    Public Shared Function OznaciPrenesen(ByVal BrLista As String, Optional ByVal Prenesen As String = "") As Boolean

        Dim Cmd As SqlServerCe.SqlCeCommand = New SqlServerCe.SqlCeCommand
        OznaciPrenesen = False
        Try
            With Cmd
                .Connection = cn
                .CommandType = CommandType.Text
                ' IIf returns Object, so the result is passed through ObjVoStr to get a String.
                Dim Pren As String = ObjVoStr(IIf(Prenesen = "", "D", Prenesen))
                .CommandText = "UPDATE ePopis SET Prenesen = ? " & _
                                "WHERE Broj_Lista=?"
                .Parameters.Clear()
                ' Parameters.Add with a value lets the provider infer each type; BrLista is bound
                ' as the string it arrived as.
                .Parameters.Add("Prenesen", Pren)
                .Parameters.Add("Broj_Lista", BrLista)
                .ExecuteNonQuery()
                OznaciPrenesen = True
            End With
        Catch SqlExc As SqlServerCe.SqlCeException
            PrikaziCEGreska(SqlExc)
        Catch Exc As Exception
            MessageBox.Show(Exc.Message)
        End Try
        Cmd.Dispose()
    End Function

    ''' <summary>
    ''' Deletes ePopis rows marked D dated on or before today minus DenaNazad days, together with
    ''' their PopListi rows, but spares for each Sifra_OE the row with the highest Broj_Lista
    ''' recorded in PomPopis. With DenaNazad = 7, rows dated up to seven days ago qualify.
    ''' Date.Today has no time part, so a row on the cutoff day with a later time of day is kept.
    ''' </summary>
    Public Shared Function BrisiPreneseni(ByVal DenaNazad As Int32) As Boolean
        Dim DatumDo As Date = Date.Today.AddDays(DenaNazad * (-1))
        Dim Cmd As New SqlServerCe.SqlCeCommand
        Dim Tran As SqlServerCe.SqlCeTransaction
        Dim TranZapo As Boolean = False
        BrisiPreneseni = False
        ' If building PomPopis fails partway, the table may still exist, so it is dropped here
        ' with any error ignored; otherwise the next CREATE TABLE would fail.
        If Not TabelaMaxBr() Then
            MessageBox.Show("Ne moze da se najdat poslednite dok.")
            Try
                With Cmd
                    .Connection = cn
                    .CommandType = CommandType.Text
                    .CommandText = "DROP TABLE PomPopis"
                    .ExecuteNonQuery()
                End With
            Catch Exc As Exception
            End Try
            Exit Function
        End If
        Try
            ' Both deletes share one transaction so PopListi and ePopis are cleared together or
            ' not at all.
            Tran = cn.BeginTransaction  ' Start Transaction 
            TranZapo = True
            With Cmd
                .Connection = cn
                .CommandType = CommandType.Text
                .Transaction = Tran
                ' PopListi goes first because its subquery selects PopisIDs from ePopis rows that
                ' the next statement removes.
                .CommandText = "DELETE PopListi WHERE PopisID IN (SELECT PopisID FROM ePopis WHERE Prenesen='D' AND Datum <=?) AND PopisID NOT IN (SELECT PopisID FROM PomPopis)"
                .Parameters.Clear()
                .Parameters.Add("Datum", DatumDo)
                .ExecuteNonQuery()
                ' Only CommandText changes; the Datum parameter added above stays bound and is
                ' reused for this statement.
                .CommandText = "DELETE ePopis WHERE Prenesen='D' AND Datum <=? AND PopisID NOT IN (SELECT PopisID FROM PomPopis)"
                .ExecuteNonQuery()
            End With
            Tran.Commit() ' Commit Transaction 
            TranZapo = False
            ' The committed transaction is detached before the DROP, which then runs on its own
            ' outside it.
            Cmd.Transaction = Nothing
            Cmd.Parameters.Clear()
            Cmd.CommandText = "DROP TABLE PomPopis"
            Cmd.ExecuteNonQuery()
            BrisiPreneseni = True
        Catch SqlExc As SqlServerCe.SqlCeException
            ' Rollback runs only when BeginTransaction succeeded, as tracked by TranZapo. PomPopis
            ' is then still dropped, with its own error handling, so a later run can create it
            ' again.
            If TranZapo Then Tran.Rollback() ' Rollback Transaction 
            PrikaziCEGreska(SqlExc)
            Try
                Cmd.Parameters.Clear()
                Cmd.CommandText = "DROP TABLE PomPopis"
                Cmd.ExecuteNonQuery()
            Catch ExcSql As SqlServerCe.SqlCeException
                PrikaziCEGreska(ExcSql)
            Catch Exc As Exception
                MessageBox.Show(Exc.Message)
            End Try
        Catch Exc As Exception
            MessageBox.Show(Exc.Message)
        End Try
        Cmd.Dispose()
    End Function

    ''' <summary>
    ''' Builds PomPopis with one row per Sifra_OE holding its highest Broj_Lista and that row's
    ''' PopisID. If Sifra_OE 3 has lists 5 and 8, the table gets the PopisID of list 8, with 3 and
    ''' 8. CREATE TABLE fails when the table already exists, so callers must drop it after use.
    ''' Returns True only when every step succeeds.
    ''' </summary>
    Private Shared Function TabelaMaxBr() As Boolean
        Dim Cmd As New SqlServerCe.SqlCeCommand
        Dim SqlRead As SqlServerCe.SqlCeDataReader
        Dim IsZapisal As Boolean = False
        TabelaMaxBr = False
        Try
            With Cmd
                .Connection = cn
                .CommandType = CommandType.Text
                .CommandText = "CREATE TABLE PomPopis (PopisID int, Sifra_OE smallint, Broj_Lista int)"
                .ExecuteNonQuery()
                ' The grouped insert cannot carry PopisID, so that column starts empty and is
                ' filled by the join and updates below.
                .CommandText = "INSERT PomPopis (Sifra_OE, Broj_Lista) SELECT Sifra_OE, Max(Broj_Lista) FROM ePopis GROUP BY Sifra_OE"
                .ExecuteNonQuery()
                .CommandText = "SELECT P.*, D.PopisID DID FROM PomPopis P INNER JOIN ePopis D ON P.Sifra_OE=D.Sifra_OE AND P.Broj_Lista=D.Broj_Lista"
                SqlRead = Cmd.ExecuteReader
                Dim SifOE As Integer
                Dim BrLis As Integer
                Dim PopId As Integer
                ' Rows are buffered in a list because the updates use the same command, which
                ' needs the reader closed first.
                Dim Redovi As New System.Collections.Generic.List(Of Integer())
                Do While SqlRead.Read
                    PopId = ObjVoInt(SqlRead.Item("DID"))
                    SifOE = ObjVoInt(SqlRead.Item("Sifra_OE"))
                    BrLis = ObjVoInt(SqlRead.Item("Broj_Lista"))
                    Redovi.Add(New Integer() {PopId, SifOE, BrLis})
                Loop
                SqlRead.Close()
                For Each Red As Integer() In Redovi
                    With Cmd
                        .CommandText = "Update PomPopis SET PopisID=? WHERE Sifra_OE=? AND Broj_Lista=?"
                        .Parameters.Clear()
                        .Parameters.Add("PopisID", Red(0))
                        .Parameters.Add("Sifra_OE", Red(1))
                        .Parameters.Add("Broj_Lista", Red(2))
                        .ExecuteNonQuery()
                    End With
                Next
                IsZapisal = True
            End With
        Catch SqlExc As SqlServerCe.SqlCeException
            PrikaziCEGreska(SqlExc)
        Catch Exc As Exception
            MessageBox.Show(Exc.Message)
        End Try
        ' Closes the reader again in case an exception left it open; if it was never opened, the
        ' resulting error is swallowed.
        Try
            SqlRead.Close()
        Catch Exc As Exception
        End Try
        Cmd.Dispose()
        TabelaMaxBr = IsZapisal
    End Function


    Private Shared Sub PodgotviZemiPoslNepraten()
        If Not cmdZemiPoslNepraten Is Nothing Then Exit Sub
        cmdZemiPoslNepraten = New SqlServerCe.SqlCeCommand
        Try
            With cmdZemiPoslNepraten
                .Connection = cn
                .CommandType = CommandType.Text
                ' Finds the highest Broj_Lista for one Sifra_OE among rows whose Prenesen is NULL
                ' or anything other than D.
                .CommandText = "Select Max(Broj_Lista) Broj_Lista From ePopis Where (Prenesen IS NULL OR Prenesen<>'D') AND Sifra_OE=?"
                .Parameters.Clear()
                .Parameters.Add(New SqlServerCe.SqlCeParameter("Sifra_Oe", SqlDbType.SmallInt))
                .Prepare()
            End With
        Catch SqlExc As SqlServerCe.SqlCeException
            PrikaziCEGreska(SqlExc)
        Catch Exc As Exception
            MessageBox.Show(Exc.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Broj_Lista receives that number and the result is True once a row is read. It is set to 0
    ''' only when the reader returns no row, and on an error it keeps the caller's value.
    ''' </summary>
    Public Shared Function ZemiPoslNepraten(ByVal Sifra_OE As String, ByRef Broj_Lista As Integer) As Boolean
        Dim SqlRead As SqlServerCe.SqlCeDataReader
        ZemiPoslNepraten = False
        PodgotviZemiPoslNepraten()
        Try
            With cmdZemiPoslNepraten
                .Parameters(0).Value = TxtVoInt(Sifra_OE)
                SqlRead = .ExecuteReader
                If SqlRead.Read Then
                    Broj_Lista = ObjVoInt(SqlRead.Item("Broj_Lista"))
                    ZemiPoslNepraten = True
                Else
                    Broj_Lista = 0 ' znaci nema posledno ne prenesenpopis
                End If
                SqlRead.Close()
            End With
        Catch SqlExc As SqlServerCe.SqlCeException
            PrikaziCEGreska(SqlExc)
        Catch Exc As Exception
            MessageBox.Show(Exc.Message)
        End Try

    End Function

End Class
