' Reads and writes rows of the SQL Server Compact table ePrevoznik through the shared connection
' modPrv.cn, and maps each row's Sifra_Prev and ImePrev into a PrevPolinja value. The single-row
' lookup, insert and update reuse prepared commands cached in shared fields. The Podgotvi routines
' build these on first use, and CmdInicSite drops them so they are rebuilt on the next call. Name
' searches and the full listing build a fresh command each time, and either fill the DataSet table
' named by ImeTabelaVoDataSet or grow a PrevPolinja array. Errors raised while a command runs are
' caught and shown to the user, and the method then reports False or -1 instead of rethrowing.
Imports System.Data.SqlServerCe

Public Class BazaPrevoznikCE

    ''' <summary>
    ''' Holds one ePrevoznik row as trimmed strings; DodeliPolinja fills it from a reader, and the
    ''' insert and update methods read it.
    ''' </summary>
    Public Structure PrevPolinja
        Public Sifra_Prev As String
        Public ImePrev As String
    End Structure

    ''' <summary>
    ''' Prepared lookup, insert and update commands, cached in shared fields and used by every
    ''' caller; each stays Nothing until its Podgotvi routine runs, and becomes Nothing again after
    ''' CmdInicSite.
    ''' </summary>
    Public Shared cmdZemiStrEden As SqlCeCommand
    Public Shared cmdZacuvajPrevoznik As SqlCeCommand
    Public Shared cmdIzmeniPrevoznik As SqlCeCommand
    ''' <summary>
    ''' Name of the DataTable that the DataSet-filling methods create or add rows to inside the
    ''' caller's DataSet.
    ''' </summary>
    Public Shared ImeTabelaVoDataSet As String = "ePrevoznik"

    ''' <summary>
    ''' Disposes and clears all three cached commands, so the next lookup, insert or update prepares
    ''' a new one against whatever modPrv.cn holds at that time; for a command never built, its step
    ''' does nothing.
    ''' </summary>
    Public Shared Sub CmdInicSite()
        If cmdZemiStrEden IsNot Nothing Then cmdZemiStrEden.Dispose()
        cmdZemiStrEden = Nothing
        If cmdZacuvajPrevoznik IsNot Nothing Then cmdZacuvajPrevoznik.Dispose()
        cmdZacuvajPrevoznik = Nothing
        If cmdIzmeniPrevoznik IsNot Nothing Then cmdIzmeniPrevoznik.Dispose()
        cmdIzmeniPrevoznik = Nothing
    End Sub

    Private Shared Sub PodgotviZemiStrEden()
        ' The command is built only once; later calls return here and reuse the prepared
        ' statement.
        If Not cmdZemiStrEden Is Nothing Then Exit Sub
        cmdZemiStrEden = New SqlCeCommand
        Try
            With cmdZemiStrEden
                .Connection = modPrv.cn
                .CommandType = CommandType.Text
                ' The ? placeholder is positional, so parameter 0 binds to Sifra_Prev; its NChar
                ' type and size 6 are declared before Prepare compiles the statement.
                .CommandText = "Select * From ePrevoznik Where Sifra_Prev=?"
                .Parameters.Clear()
                .Parameters.Add(New SqlCeParameter("Sifra_Prev", SqlDbType.NChar))
                .Parameters(0).Size = 6
                .Prepare()
            End With
        Catch ex As SqlCeException
            UnvCE.PrikaziCEGreska(ex)
        Catch ex As Exception
            MessageBox.Show(ex.GetBaseException().ToString() + " " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up one row by exact Sifra_Prev and copies it into PrevSite. Returns True only when a
    ''' row was read, and False when nothing matched or an error was shown; in those cases PrevSite
    ''' keeps whatever it held before.
    ''' </summary>
    Public Shared Function ZemiStr(ByVal SifPrev As String, ByRef PrevSite As PrevPolinja) As Boolean
        Dim MyReader As SqlCeDataReader
        ZemiStr = False
        PodgotviZemiStrEden()
        Try
            With cmdZemiStrEden
                .Parameters(0).Value = SifPrev
                ' SingleRow asks the provider for at most one row; any further matches are
                ' ignored.
                MyReader = .ExecuteReader(CommandBehavior.SingleRow)
            End With
            If Not MyReader.Read Then
                ZemiStr = False
            Else
                DodeliPolinja(PrevSite, MyReader)
                ZemiStr = True
            End If
            ' Closing the reader releases the shared connection for the next command.
            MyReader.Close()
        Catch ex As SqlCeException
            UnvCE.PrikaziCEGreska(ex)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function

    'vo "dataset" gi vrakja site zapisi sto go sodrzat imeprev
    Public Shared Function ZemiStr(ByVal ImePrevPoc As String, ByVal OdPocetok As Boolean, ByVal MaxZapisi As Integer, ByVal VoDataSet As DataSet) As Integer
        Dim VniPrazenArtVr As PrevPolinja() = Nothing
        Return ZemiStr(True, ImePrevPoc, OdPocetok, MaxZapisi, VniPrazenArtVr, VoDataSet, False)
    End Function

    'ostavi gi vo niza
    Public Shared Function ZemiStr(ByVal ImePrevPoc As String, ByVal OdPocetok As Boolean, ByVal MaxZapisi As Integer, ByRef PrevSiteNiza() As PrevPolinja) As Integer
        Dim VniPrazenDS As DataSet = Nothing
        Return ZemiStr(False, ImePrevPoc, OdPocetok, MaxZapisi, PrevSiteNiza, VniPrazenDS, False)
    End Function

    'vo "dataset" skrateno, so "lower(ImePrev) as ImePrevMali"
    Public Shared Function ZemiStr(ByVal ImePrevPoc As String, ByVal OdPocetok As Boolean, ByVal MaxZapisi As Integer, ByVal VoDataSet As DataSet, ByVal Skrateno As Boolean) As Integer
        Dim VniPrazenArtVr As PrevPolinja() = Nothing
        Return ZemiStr(True, ImePrevPoc, OdPocetok, MaxZapisi, VniPrazenArtVr, VoDataSet, Skrateno)
    End Function

    ''' <summary>
    ''' Shared search behind the three public overloads. VratiVoDataSet chooses between filling
    ''' VoDataSet and growing PrevSiteNiza, and the other output is ignored. The returned number
    ''' comes only from the array path and is the last array index: three matches return 2, and no
    ''' match returns -1 with PrevSiteNiza left as passed in. The DataSet path and any error return
    ''' -1.
    ''' </summary>
    Private Shared Function ZemiStr(ByVal VratiVoDataSet As Boolean, ByVal ImePrevPoc As String, ByVal OdPocetok As Boolean, ByVal MaxZapisi As Integer, ByRef PrevSiteNiza() As PrevPolinja, ByRef VoDataSet As DataSet, ByVal Skrateno As Boolean) As Integer
        Dim BrojZap As Integer = -1
        Dim Cmd As New SqlCeCommand
        Dim NizaCirilicaK, ImePrevPocK As String
        Dim ImaCirilica As Boolean
        ' OdPocetok chooses prefix or substring matching: with ImePrevPoc "Ma" the pattern is
        ' "Ma%" when True and "%Ma%" when False; any % or _ typed by the user also acts as a LIKE
        ' wildcard.
        If OdPocetok = True Then
            ImePrevPocK = ImePrevPoc & "%"
        Else
            ImePrevPocK = "%" & ImePrevPoc & "%"
        End If
        Try
            With Cmd
                .Connection = modPrv.cn
                .CommandType = CommandType.Text
                ' When UnvBazi.AdjNasiBukvi_Z_S_C returns True, it supplies an alternative search
                ' string in NizaCirilicaK; that string gets the same wildcards and is OR'ed into
                ' the WHERE clause, so either string can match.
                ImaCirilica = UnvBazi.AdjNasiBukvi_Z_S_C(ImePrevPoc, NizaCirilicaK)
                If ImaCirilica Then
                    If OdPocetok = True Then
                        NizaCirilicaK = NizaCirilicaK & "%"
                    Else
                        NizaCirilicaK = "%" & NizaCirilicaK & "%"
                    End If
                    ' Skrateno returns only the code, a lower-cased copy of the name as
                    ' ImePrevMali and the code again as Sifra_Prev_Mali, instead of every column.
                    If Skrateno = True Then
                        .CommandText = "Select Sifra_Prev, lower(ImePrev) as ImePrevMali, Sifra_Prev as Sifra_Prev_Mali" & _
                                         " From ePrevoznik Where ImePrev like ?" & _
                                         " or ImePrev like ? order by ImePrev"
                    Else
                        .CommandText = "Select * From ePrevoznik Where ImePrev like ?" & _
                                         " or ImePrev like ? order by ImePrev"
                    End If
                Else
                    If Skrateno = True Then
                        .CommandText = "Select Sifra_Prev, lower(ImePrev) as ImePrevMali, Sifra_Prev as Sifra_Prev_Mali" & _
                                         " From ePrevoznik Where ImePrev like ? order by ImePrev"
                    Else
                        .CommandText = "Select * From ePrevoznik Where ImePrev like ? order by ImePrev"
                    End If
                End If
                ' Parameters bind to the ? marks by position, so the main pattern must be added
                ' first and the alternative second; the alternative is added only when the query
                ' text has a second marker.
                .Parameters.Clear()
                .Parameters.Add(New SqlCeParameter("ImePrevPoc", ImePrevPocK))
                If ImaCirilica Then
                    .Parameters.Add(New SqlCeParameter("NizaCirilica", NizaCirilicaK))
                End If
            End With
            If VratiVoDataSet Then
                Dim slc_cmd As New SqlCeDataAdapter
                slc_cmd.SelectCommand = Cmd
                ' Fill creates the ImeTabelaVoDataSet table in VoDataSet if it is absent and
                ' otherwise adds rows to it, so a caller wanting a fresh list must clear that
                ' table first.
                slc_cmd.Fill(VoDataSet, ImeTabelaVoDataSet)
            Else
                Dim MyReader As SqlCeDataReader
                MyReader = Cmd.ExecuteReader()
                BrojZap = -1
                While MyReader.Read
                    BrojZap += 1
                    ' ReDim Preserve grows the array by one element per row and keeps the earlier
                    ' entries; BrojZap is both the new upper bound and the index being filled.
                    ReDim Preserve PrevSiteNiza(BrojZap)
                    DodeliPolinja(PrevSiteNiza(BrojZap), MyReader)
                End While
                MyReader.Close()
            End If
        Catch ex As SqlCeException
            BrojZap = -1
            UnvCE.PrikaziCEGreska(ex)
        Catch ex As Exception
            BrojZap = -1
            MessageBox.Show(ex.Message)
        End Try
        ' Cmd is created fresh on each call, so it is disposed here after both the success and the
        ' error paths.
        Cmd.Dispose()
        Return BrojZap
    End Function

    ''' <summary>
    ''' Deletes every row of ePrevoznik; returns True only when the statement ran without an
    ''' exception.
    ''' </summary>
    Public Shared Function BrisiSiteZapisi() As Boolean
        BrisiSiteZapisi = False
        Dim slc_cmd As New SqlCeCommand
        With slc_cmd
            .Connection = modPrv.cn
            .CommandType = CommandType.Text
            .CommandText = "DELETE FROM ePrevoznik"
            .Parameters.Clear()
            Try
                .ExecuteNonQuery()
                BrisiSiteZapisi = True
            Catch ex As SqlCeException
                UnvCE.PrikaziCEGreska(ex)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
            .Dispose()
        End With
    End Function

    ''' <summary>
    ''' Copies Sifra_Prev and ImePrev from the reader's current row and trims both: Sifra_Prev is
    ''' bound as NChar(6), so a stored "AB" arrives padded as "AB    " and leaves as "AB".
    ''' </summary>
    Private Shared Sub DodeliPolinja(ByRef PrevSite As PrevPolinja, ByVal SqlRead As SqlCeDataReader)
        PrevSite.Sifra_Prev = Konv.ObjVoStr(SqlRead("Sifra_Prev")).Trim
        PrevSite.ImePrev = Konv.ObjVoStr(SqlRead("ImePrev")).Trim
    End Sub

    Private Shared Sub PodgotviZacuvajPrevoznik()
        If Not cmdZacuvajPrevoznik Is Nothing Then Exit Sub
        cmdZacuvajPrevoznik = New SqlCeCommand
        Try
            With cmdZacuvajPrevoznik
                .Connection = modPrv.cn
                .CommandType = CommandType.Text
                ' Both values are bound by position: Sifra_Prev first as NChar(6), then ImePrev as
                ' NVarChar(40).
                .CommandText = "Insert ePrevoznik (Sifra_Prev, ImePrev) Values(?,?) "

                .Parameters.Clear()
                .Parameters.Add(New SqlCeParameter("Sifra_Prev", SqlDbType.NChar))
                .Parameters(0).Size = 6
                .Parameters.Add(New SqlCeParameter("ImePrev", SqlDbType.NVarChar))
                .Parameters(1).Size = 40
                .Prepare()
            End With
        Catch ex As SqlCeException
            UnvCE.PrikaziCEGreska(ex)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Inserts PrevSite as a new row with the cached prepared command. Returns True on success;
    ''' when the insert raises a SqlCeException, it shows the code, reports the error and returns
    ''' False.
    ''' </summary>
    Public Shared Function ZacuvajPrevoznik(ByVal PrevSite As PrevPolinja) As Boolean
        ZacuvajPrevoznik = False
        PodgotviZacuvajPrevoznik()
        ' Application.DoEvents lets pending window messages run before the insert executes.
        Application.DoEvents()
        Dim PomDec As Decimal
        PomDec = 1
        With cmdZacuvajPrevoznik
            .Parameters(0).Value = PrevSite.Sifra_Prev
            .Parameters(1).Value = PrevSite.ImePrev
            Try
                .ExecuteNonQuery()
                ZacuvajPrevoznik = True
            Catch ex As SqlCeException
                MessageBox.Show("Nov artikl " + PrevSite.Sifra_Prev)
                UnvCE.PrikaziCEGreska(ex)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End With
    End Function


    ''' <summary>
    ''' Fills VoDataSet's ImeTabelaVoDataSet table with every ePrevoznik row ordered by ImePrev; the
    ''' result stays False if Fill throws, because it is set to True only after Fill returns.
    ''' </summary>
    Public Shared Function PreglPrev(ByVal VoDataSet As DataSet) As Boolean
        'vo "dataset" da gi nosi site prevoznici
        Dim slc_cmd As New SqlCeCommand
        With slc_cmd
            .Connection = modPrv.cn
            .CommandType = CommandType.Text
            .CommandText = "Select * From ePrevoznik ORDER BY ImePrev"
            Try
                Dim slc_csda As New SqlCeDataAdapter
                slc_csda.SelectCommand = slc_cmd
                slc_csda.Fill(VoDataSet, ImeTabelaVoDataSet)
                PreglPrev = True
            Catch ex As SqlCeException
                UnvCE.PrikaziCEGreska(ex)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End With
        slc_cmd.Dispose()
        slc_cmd = Nothing
    End Function

    Private Shared Sub PodgotviIzmeniPrevoznik()
        If Not cmdIzmeniPrevoznik Is Nothing Then Exit Sub
        cmdIzmeniPrevoznik = New SqlCeCommand
        Try
            With cmdIzmeniPrevoznik
                .Connection = modPrv.cn
                .CommandType = CommandType.Text
                ' SET comes before WHERE in the text, so parameter 0 is the new ImePrev and
                ' parameter 1 is the Sifra_Prev key; IzmeniPrevoznik assigns them in that order.
                .CommandText = "Update ePrevoznik" & _
                    " SET ImePrev=? WHERE Sifra_Prev=?"
                .Parameters.Clear()
                .Parameters.Add(New SqlCeParameter("ImePrev", SqlDbType.NVarChar, 40))
                .Parameters.Add(New SqlCeParameter("Sifra_Prev", SqlDbType.NChar, 6))
                .Prepare()
            End With
        Catch ex As SqlCeException
            UnvCE.PrikaziCEGreska(ex)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Renames the row whose Sifra_Prev matches PrevSite; the affected-row count is not checked, so
    ''' a code with no row still returns True.
    ''' </summary>
    Public Shared Function IzmeniPrevoznik(ByVal PrevSite As PrevPolinja) As Boolean
        IzmeniPrevoznik = False
        PodgotviIzmeniPrevoznik()
        Try
            With cmdIzmeniPrevoznik
                .Parameters(0).Value = PrevSite.ImePrev
                .Parameters(1).Value = PrevSite.Sifra_Prev
                .ExecuteNonQuery()
                IzmeniPrevoznik = True
            End With
        Catch ex As SqlCeException
            MessageBox.Show("Nov artikl " + PrevSite.Sifra_Prev)
            UnvCE.PrikaziCEGreska(ex)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function

End Class
