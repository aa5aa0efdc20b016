' Reads and writes packing-list header rows in the ePakLista table of a SQL Server CE database
' through the shared connection modPrv.cn. Each operation first calls its Podgotvi routine, which
' builds and prepares a shared SqlCeCommand once and then reuses it, filling parameters by
' position on every call. CmdInicSite discards those cached commands so they are rebuilt on next
' use. Most methods catch errors themselves and show them to the user, reporting the outcome only
' through a Boolean or Integer result. BrisiPreneseni relies on TabelaMaxBr to build the scratch
' table PomPakLista, and drops that table again afterwards.
Imports System.Data.SqlServerCe
Public Class BazaPakListaCE

  ''' <summary>
  ''' One ePakLista row; DodeliPolinja fills the first four fields from a reader, and the insert and
  ''' update commands read the same four fields.
  ''' </summary>
  Public Structure PakListaPolinja
    Dim Sifra_Oe As Integer
    Dim Broj_Pak As Integer
    Dim Datum As Date
    Dim Broj_Rabn As Integer

    Dim Sifra_Dok As Integer
  End Structure

  ''' <summary>
  ''' Both DataSet-returning queries fill this table name, so their rows land in the same DataTable
  ''' of the caller's DataSet.
  ''' </summary>
  Public Shared ImeTabelaVoDataSet As String = "ePakLista"

  ''' <summary>
  ''' Cached commands: Nothing means not yet built, and each Podgotvi routine creates its command
  ''' only while the field is Nothing.
  ''' </summary>
  Public Shared cmdSledenId As SqlCeCommand
  Public Shared cmdZemiStrEden As SqlCeCommand
  Public Shared cmdZemiStrNiza As SqlCeCommand
  Public Shared cmdZemiStrNizaDok As SqlCeCommand
  Public Shared cmdZacuvajPakLista As SqlCeCommand
  Public Shared cmdIzmeniPakLista As SqlCeCommand
  Public Shared cmdBrisiPakLista As SqlCeCommand
  Public Shared cmdPreglNaDok As SqlCeCommand

  ''' <summary>
  ''' Disposes and clears every cached command, so the next call to each public method rebuilds it
  ''' with the current modPrv.cn and the current Sifra_OE_Pak that cmdSledenId bakes into its SQL
  ''' text.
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

    If cmdZacuvajPakLista IsNot Nothing Then cmdZacuvajPakLista.Dispose()
    cmdZacuvajPakLista = Nothing
    If cmdIzmeniPakLista IsNot Nothing Then cmdIzmeniPakLista.Dispose()
    cmdIzmeniPakLista = Nothing
    If cmdBrisiPakLista IsNot Nothing Then cmdBrisiPakLista.Dispose()
    cmdBrisiPakLista = Nothing
    If cmdPreglNaDok IsNot Nothing Then cmdPreglNaDok.Dispose()
    cmdPreglNaDok = Nothing
  End Sub

  ''' <summary>
  ''' The unit code is concatenated into the SQL text when the command is built, not passed as a
  ''' parameter, so a later change to Sifra_OE_Pak is seen only after CmdInicSite.
  ''' </summary>
  Private Shared Sub PodgotviSledenId()
    If cmdSledenId IsNot Nothing Then
      Return
    End If

    cmdSledenId = New SqlCeCommand
    Try
      With cmdSledenId
        .Connection = modPrv.cn
        .CommandType = CommandType.Text
        .CommandText = "Select Max(Broj_Pak) MaxBrojPak From ePakLista WHERE Sifra_OE=" & BazaKonfigCE.TekOpcii.Sifra_OE_Pak
        .Parameters.Clear()
        .Prepare()
      End With
    Catch cEx As SqlCeException
      PrikaziCEGreska(cEx)
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Returns the next free Broj_Pak for the configured unit, computed as the current maximum plus
  ''' one; if the query fails before a value is assigned, -1 is returned.
  ''' </summary>
  Public Shared Function SledenBrojPak() As Integer
    Dim n As Integer = -1
    Dim rdr As SqlCeDataReader
    Dim orig As Integer

    PodgotviSledenId()

    Try
      With cmdSledenId
        rdr = .ExecuteReader(CommandBehavior.SingleRow)
      End With

      ' Max over no matching rows still returns one row, holding NULL; whatever Konv.ObjVoInt
      ' makes of it, a result of zero or below starts numbering at 1.
      If rdr.Read Then
        orig = Konv.ObjVoInt(rdr("MaxBrojPak"))
        If orig <= 0 Then
          n = 1
        Else
          ' Example: an existing maximum of 41 gives 42.
          n = orig + 1
        End If
      Else
        n = 1
      End If

      rdr.Close()
    Catch cEx As SqlCeException
      PrikaziCEGreska(cEx)
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try

    Return n
  End Function

  ''' <summary>
  ''' Parameters are positional, so they must be added in the same order as the ? markers: unit
  ''' first, then number.
  ''' </summary>
  Private Shared Sub PodgotviZemiStrEden()
    If cmdZemiStrEden IsNot Nothing Then
      Return
    End If

    cmdZemiStrEden = New SqlCeCommand
    Try
      With cmdZemiStrEden
        .Connection = modPrv.cn
        .CommandType = CommandType.Text
        .CommandText = "Select Sifra_Oe, Broj_Pak, Datum, Broj_Rabn From ePakLista Where Sifra_Oe=? and Broj_Pak=? "
        .Parameters.Clear()
        .Parameters.Add(New SqlCeParameter("Sifra_Oe", SqlDbType.SmallInt))
        .Parameters.Add(New SqlCeParameter("Broj_Pak", SqlDbType.Int))
        .Prepare()
      End With
    Catch cEx As SqlCeException
      PrikaziCEGreska(cEx)
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try
  End Sub

  Private Shared Sub PodgotviZemiStrNiza()
    If cmdZemiStrNiza IsNot Nothing Then
      Return
    End If

    cmdZemiStrNiza = New SqlCeCommand
    Try
      With cmdZemiStrNiza
        .Connection = modPrv.cn
        .CommandType = CommandType.Text
        .CommandText = "Select Sifra_Oe, Broj_Pak, Datum, Broj_Rabn From ePakLista"
        .Parameters.Clear()
        .Prepare()
      End With
    Catch cEx As SqlCeException
      PrikaziCEGreska(cEx)
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Looks up one header by its text keys, converted with Konv.TxtVoInt. The structure is filled
  ''' only when a row is found; on no row or on error it is left unchanged and False is returned.
  ''' </summary>
  Public Shared Function ZemiStr(Sif_Oe As String, Br_Dok As String, ByRef PakListaSite As PakListaPolinja) As Boolean
    Dim ok As Boolean = False
    Dim rdr As SqlCeDataReader

    PodgotviZemiStrEden()

    Try
      With cmdZemiStrEden
        .Parameters(0).Value = Konv.TxtVoInt(Sif_Oe)
        .Parameters(1).Value = Konv.TxtVoInt(Br_Dok)
        rdr = .ExecuteReader()
      End With
      If rdr.Read Then
        DodeliPolinja(PakListaSite, rdr)
        ok = True
      End If
      rdr.Close()
    Catch cEx As SqlCeException
      PrikaziCEGreska(cEx)
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try

    Return ok
  End Function

  ''' <summary>
  ''' With VratiVoDataSet the rows go into VoDataSet and n stays -1 whatever happens. Otherwise the
  ''' array is rebuilt and the index of its last element is returned, e.g. 3 rows give 2, and no
  ''' rows give -1 with the array untouched.
  ''' </summary>
  Public Shared Function ZemiStr(VratiVoDataSet As Boolean, ByRef PakListaSiteNiza() As PakListaPolinja, VoDataSet As DataSet) As Integer
    Dim n As Integer = -1
    Dim cmd As SqlCeCommand

    PodgotviZemiStrNiza()
    cmd = cmdZemiStrNiza

    Try
      If VratiVoDataSet Then
        Dim da As New SqlCeDataAdapter
        da.SelectCommand = cmd
        da.Fill(VoDataSet, ImeTabelaVoDataSet)
      Else
        Dim dr As SqlCeDataReader = cmd.ExecuteReader()
        n = -1
        While (dr.Read())
          n += 1
          ' The array grows by one element per row while keeping earlier entries; because it is
          ' passed ByRef, the caller receives the resized array.
          ReDim Preserve PakListaSiteNiza(n)
          DodeliPolinja(PakListaSiteNiza(n), dr)
        End While
        dr.Close()
      End If
    Catch sEx As SqlCeException
      n = -1
      PrikaziCEGreska(sEx)
    Catch ex As Exception
      n = -1
      MessageBox.Show(ex.Message)
    End Try

    Return n
  End Function

  ''' <summary>
  ''' Reads columns by name, so any query used with it must return Sifra_Oe, Broj_Pak, Datum and
  ''' Broj_Rabn under those names; Sifra_Dok is not touched.
  ''' </summary>
  Private Shared Sub DodeliPolinja(ByRef PakListaSite As PakListaPolinja, SqlRead As SqlCeDataReader)
    PakListaSite.Sifra_Oe = Konv.ObjVoInt(SqlRead("Sifra_Oe"))
    PakListaSite.Broj_Pak = Konv.ObjVoInt(SqlRead("Broj_Pak"))
    PakListaSite.Datum = Konv.ObjVoDate(SqlRead("Datum"))
    PakListaSite.Broj_Rabn = Konv.ObjVoInt(SqlRead("Broj_Rabn"))
  End Sub

  Private Shared Sub PodgotviZacuvajPakLista()
    If cmdZacuvajPakLista IsNot Nothing Then
      Return
    End If

    cmdZacuvajPakLista = New SqlCeCommand
    Try
      With cmdZacuvajPakLista
        .Connection = modPrv.cn
        .CommandType = CommandType.Text
        .CommandText = "Insert ePakLista (Sifra_Oe, Broj_Pak, Datum, Broj_Rabn) Values(?,?,?,?) "
        .Parameters.Clear()
        .Parameters.Add(New SqlCeParameter("Sifra_Oe", SqlDbType.SmallInt))
        .Parameters.Add(New SqlCeParameter("Broj_Pak", SqlDbType.Int))
        .Parameters.Add(New SqlCeParameter("Datum", SqlDbType.DateTime))
        .Parameters.Add(New SqlCeParameter("Broj_Rabn", SqlDbType.Int))
        .Prepare()
      End With
    Catch cEx As SqlCeException
      PrikaziCEGreska(cEx)
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' The caller owns the transaction. Transaction is reassigned on every call because the cached
  ''' command keeps the one from the previous call. Setting cmd to Nothing afterwards only clears
  ''' the local reference; the cached command stays in place.
  ''' </summary>
  Public Shared Function ZacuvajPakLista(sqlTransCE As SqlCeTransaction, PakListaSite As PakListaPolinja) As Boolean
    Dim ok As Boolean = False
    Dim cmd As SqlCeCommand

    PodgotviZacuvajPakLista()

    cmd = cmdZacuvajPakLista
    cmd.Transaction = sqlTransCE
    With PakListaSite
      cmd.Parameters(0).Value = .Sifra_Oe
      cmd.Parameters(1).Value = .Broj_Pak
      cmd.Parameters(2).Value = .Datum
      cmd.Parameters(3).Value = .Broj_Rabn
    End With
    Try
      cmd.ExecuteNonQuery()
      ok = True
    Catch cEx As SqlCeException
      PrikaziCEGreska(cEx)
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try
    cmd = Nothing

    Return ok
  End Function

  Private Shared Sub PodgotviIzmeniPakLista()
    If cmdIzmeniPakLista IsNot Nothing Then
      Return
    End If

    cmdIzmeniPakLista = New SqlCeCommand
    Try
      With cmdIzmeniPakLista
        .Connection = modPrv.cn
        .CommandType = CommandType.Text
        ' SET values come before the key values in the ? order, which is why the parameters are
        ' added as Datum, Broj_Rabn, Sifra_Oe, Broj_Pak.
        .CommandText = "Update ePakLista set Datum= ?, Broj_Rabn= ? Where Sifra_Oe = ? and Broj_Pak = ? "
        .Parameters.Clear()
        .Parameters.Add(New SqlCeParameter("Datum", SqlDbType.DateTime))
        .Parameters.Add(New SqlCeParameter("Broj_Rabn", SqlDbType.Int))
        .Parameters.Add(New SqlCeParameter("Sifra_Oe", SqlDbType.SmallInt))
        .Parameters.Add(New SqlCeParameter("Broj_Pak", SqlDbType.Int))
        .Prepare()
      End With
    Catch cEx As SqlCeException
      PrikaziCEGreska(cEx)
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Updates only Datum and Broj_Rabn; the key fields of the structure select the row and cannot be
  ''' changed here.
  ''' </summary>
  Public Shared Function IzmeniPakLista(sqlTransCE As SqlCeTransaction, PakListaSite As PakListaPolinja) As Boolean
    Dim ok As Boolean = False
    Dim cmd As SqlCeCommand

    PodgotviIzmeniPakLista()

    cmd = cmdIzmeniPakLista
    cmd.Transaction = sqlTransCE
    With PakListaSite
      cmd.Parameters(0).Value = .Datum
      cmd.Parameters(1).Value = .Broj_Rabn
      cmd.Parameters(2).Value = .Sifra_Oe
      cmd.Parameters(3).Value = .Broj_Pak
    End With
    Try
      cmd.ExecuteNonQuery()
      ok = True
    Catch cEx As SqlCeException
      PrikaziCEGreska(cEx)
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try
    cmd = Nothing

    Return ok
  End Function

  Private Shared Sub PodgotviBrisiPakLista()
    If cmdBrisiPakLista IsNot Nothing Then
      Return
    End If

    cmdBrisiPakLista = New SqlCeCommand
    Try
      With cmdBrisiPakLista
        .Connection = modPrv.cn
        .CommandType = CommandType.Text
        .CommandText = "Delete ePakLista Where Sifra_Oe = ? and Broj_Pak = ? "
        .Parameters.Clear()
        .Parameters.Add(New SqlCeParameter("Sifra_Oe", SqlDbType.SmallInt))
        .Parameters.Add(New SqlCeParameter("Broj_Pak", SqlDbType.Int))
        .Prepare()
      End With
    Catch cEx As SqlCeException
      PrikaziCEGreska(cEx)
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Removes only the header row; rows in ePakListaStav for the same key are not touched by this
  ''' command.
  ''' </summary>
  Public Shared Function BrisiPakLista(sqlTransCE As SqlCeTransaction, Sifra_Oe As String, Broj_Pak As String) As Boolean
    Dim ok As Boolean = False
    Dim cmd As SqlCeCommand

    PodgotviBrisiPakLista()

    cmd = cmdBrisiPakLista
    cmd.Transaction = sqlTransCE
    cmd.Parameters(0).Value = Konv.TxtVoInt(Sifra_Oe)
    cmd.Parameters(1).Value = Konv.TxtVoInt(Broj_Pak)
    Try
      cmd.ExecuteNonQuery()
      ok = True
    Catch cEx As SqlCeException
      PrikaziCEGreska(cEx)
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try
    cmd = Nothing

    Return ok
  End Function

  Private Shared Sub PodgotviPreglNaDok()
    If cmdPreglNaDok IsNot Nothing Then
      Return
    End If

    cmdPreglNaDok = New SqlCeCommand
    Try
      With cmdPreglNaDok
        .Connection = modPrv.cn
        .CommandType = CommandType.Text
        ' The left join with grouping on all header columns yields each header exactly once, even
        ' when it has no items or has many. The newest date comes first, and within a date the
        ' highest number comes first.
        .CommandText = "Select D.Sifra_Oe, D.Broj_Pak, D.Datum, D.Broj_Rabn From ePakLista D  Left Outer Join ePakListaStav S On S.Sifra_Oe=D.Sifra_Oe and S.Broj_Pak=D.Broj_Pak Group By D.Sifra_Oe, D.Broj_Pak, D.Datum, D.Broj_Rabn Order by D.Datum DESC, Broj_Pak DESC"
        .Parameters.Clear()
        .Prepare()
      End With
    Catch cEx As SqlCeException
      PrikaziCEGreska(cEx)
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try
  End Sub


  ''' <summary>
  ''' Fills VoDataSet with the ordered header list and returns True only when the fill completes.
  ''' </summary>
  Public Shared Function PreglNaDok(VoDataSet As DataSet) As Boolean
    Dim ok As Boolean = False

    PodgotviPreglNaDok()

    With cmdPreglNaDok
      Try
        Dim da As New SqlCeDataAdapter
        da.SelectCommand = cmdPreglNaDok
        da.Fill(VoDataSet, ImeTabelaVoDataSet)
        ok = True
      Catch cEx As SqlCeException
        PrikaziCEGreska(cEx)
      Catch ex As Exception
        MessageBox.Show(ex.Message)
      End Try
    End With

    Return ok
  End Function


  ''' <summary>
  ''' Deletes every header row with a throwaway command and no transaction; item rows are left as
  ''' they are.
  ''' </summary>
  Public Shared Function BrisiSiteZapisi() As Boolean
    Dim ok As Boolean = False
    Dim cmd As SqlCeCommand

    cmd = New SqlCeCommand
    With cmd
      .Connection = modPrv.cn
      .CommandType = CommandType.Text
      .CommandText = "DELETE FROM ePakLista"
      .Parameters.Clear()
      Try
        .ExecuteNonQuery()
        ok = True
      Catch cEx As SqlCeException
        PrikaziCEGreska(cEx)
      Catch ex As Exception
        MessageBox.Show(ex.Message)
      End Try
    End With
    cmd.Dispose()

    Return ok
  End Function

  ''' <summary>
  ''' Kolku is zeroed first, so the caller sees 0 on any failure; True means the count query ran.
  ''' </summary>
  Public Shared Function ImaZapisiKolku(ByRef Kolku As Integer) As Boolean
    Dim ok As Boolean = False
    Dim cmd As SqlCeCommand
    Dim rdr As SqlCeDataReader

    cmd = New SqlCeCommand
    Kolku = 0
    Try
      With cmd
        .Connection = modPrv.cn
        .CommandType = CommandType.Text
        .CommandText = "Select Count (*) from ePakLista "
        .Parameters.Clear()
      End With
      rdr = cmd.ExecuteReader
      If rdr.Read Then
        Kolku = Konv.ObjVoInt(rdr.Item(0))
      End If
      ok = True
      rdr.Close()
    Catch cEx As SqlCeException
      PrikaziCEGreska(cEx)
    Catch ex As Exception
      ok = False
      MessageBox.Show(ex.Message)
    End Try
    cmd.Dispose()

    Return ok
  End Function

  ''' <summary>
  ''' Marks one header as transferred with ePrenesen = 'D', the flag BrisiPreneseni filters on when
  ''' SamoPreneseni is set. The text keys are passed straight through as parameter values.
  ''' </summary>
  Public Shared Function OznaciPrenesen(SifOE As String, BrPak As String) As Boolean
    Dim ok As Boolean = False
    Dim cmd As SqlCeCommand

    cmd = New SqlCeCommand
    With cmd
      Try
        .Connection = modPrv.cn
        .CommandType = CommandType.Text
        .CommandText = "UPDATE ePakLista SET ePrenesen = 'D' WHERE Sifra_OE=? AND Broj_Pak=?"
        .Parameters.Clear()
        .Parameters.Add("Sifra_Oe", SifOE)
        .Parameters.Add("Broj_Pak", BrPak)
        .ExecuteNonQuery()
        ok = True
      Catch cEx As SqlCeException
        PrikaziCEGreska(cEx)
      Catch ex As Exception
        MessageBox.Show(ex.Message)
      End Try
    End With
    cmd.Dispose()

    Return ok
  End Function

  ''' <summary>
  ''' Deletes headers and their items dated on or before today minus DenaNazad days, optionally only
  ''' those marked 'D'. The highest Broj_Pak of each unit is always kept, so SledenBrojPak keeps
  ''' counting from it. For example, DenaNazad = 7 removes rows dated seven or more days back.
  ''' </summary>
  Public Shared Function BrisiPreneseni(DenaNazad As Integer, SamoPreneseni As Boolean) As Boolean
    Dim ok As Boolean = False
    Dim cmd As SqlCeCommand
    Dim Datum As Date = Date.Today.AddDays(-1 * DenaNazad)
    Dim sqlTransCE As SqlCeTransaction = Nothing
    Dim Transakcija As Boolean = False
    Dim CmdText As String

    cmd = New SqlCeCommand

    'Zemi ja max vrednosta od Broj_Pak po Sifra_OE
    If TabelaMaxBr() = False Then
      MessageBox.Show("Ne moze da se najdat poslednite dok.")
      Try
        With cmd
          .Connection = modPrv.cn
          .CommandType = CommandType.Text
          .CommandText = "DROP TABLE PomPakLista"
          .ExecuteNonQuery()
        End With
      Catch ex As Exception
      End Try
      Return False
    End If

    Try
      ' Items are deleted before headers because the item delete finds its rows through an EXISTS
      ' test against headers that must still be present.
      sqlTransCE = cn.BeginTransaction
      Transakcija = True
      With cmd
        .Connection = modPrv.cn
        .CommandType = CommandType.Text
        .Transaction = sqlTransCE

        ' An item row goes when its header is old enough (and flagged 'D' if required) and its key
        ' is not a unit's maximum in PomPakLista.
        CmdText = "DELETE ePakListaStav WHERE EXISTS (SELECT * FROM ePakLista P WHERE P.Sifra_Oe = ePakListaStav.Sifra_Oe AND P.Broj_Pak = ePakListaStav.Broj_Pak AND P.Datum <='" & Konv.VoSqlDat(Datum) & "'"
        If SamoPreneseni = True Then
          CmdText = CmdText & " AND ePrenesen='D'"
        End If
        CmdText = CmdText & ") AND NOT EXISTS (SELECT * FROM PomPakLista M WHERE M.Sifra_OE = ePakListaStav.Sifra_Oe AND M.Broj_Pak = ePakListaStav.Broj_Pak)"
        .CommandText = CmdText
        .ExecuteNonQuery()
        ' The same cutoff and exclusion of the per-unit maximum applies to the headers themselves.
        CmdText = "DELETE ePakLista WHERE Datum <='" & Konv.VoSqlDat(Datum) & "' AND NOT EXISTS (SELECT * FROM PomPakLista M WHERE M.Sifra_OE = ePakLista.Sifra_Oe AND M.Broj_Pak = ePakLista.Broj_Pak)"
        If SamoPreneseni = True Then
          CmdText = CmdText & " AND ePrenesen='D'"
        End If
        .CommandText = CmdText
        .ExecuteNonQuery()
      End With
      sqlTransCE.Commit()
      ' The scratch table is dropped after the commit, outside the transaction; on a SQL CE error
      ' the work is rolled back first and the drop is still attempted.
      cmd.CommandText = "DROP TABLE PomPakLista"
      cmd.ExecuteNonQuery()
      ok = True
    Catch cEx As SqlCeException
      If Transakcija Then sqlTransCE.Rollback()
      PrikaziCEGreska(cEx)
      Try
        cmd.CommandText = "DROP TABLE PomPakLista"
        cmd.ExecuteNonQuery()
      Catch cExBr As SqlCeException
        PrikaziCEGreska(cExBr)
      Catch ex As Exception
        MessageBox.Show(ex.Message)
      End Try
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try
    cmd.Dispose()

    Return ok
  End Function

  ''' <summary>
  ''' Creates PomPakLista holding one row per unit with its highest Broj_Pak. CREATE fails if the
  ''' table is left over from a previous run, and BrisiPreneseni then drops it and returns False, so
  ''' a repeated call can succeed.
  ''' </summary>
  Private Shared Function TabelaMaxBr() As Boolean
    Dim ok As Boolean = False
    Dim cmd As SqlCeCommand

    cmd = New SqlCeCommand
    Try
      With cmd
        .Connection = modPrv.cn
        .CommandType = CommandType.Text
        .CommandText = "CREATE TABLE PomPakLista (Sifra_OE smallint, Broj_Pak int)"
        .ExecuteNonQuery()
        ' Example: a unit with numbers 10, 11 and 12 contributes the single row (unit, 12).
        .CommandText = "INSERT PomPakLista (Sifra_OE, Broj_Pak) SELECT Sifra_OE, Max(Broj_Pak) FROM ePakLista GROUP BY Sifra_OE"
        .ExecuteNonQuery()
      End With
      ok = True
    Catch cEx As SqlCeException
      PrikaziCEGreska(cEx)
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try
    cmd.Dispose()

    Return ok
  End Function

End Class
