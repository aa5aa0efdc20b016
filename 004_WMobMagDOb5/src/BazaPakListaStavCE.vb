' Reads, inserts and deletes the line rows of ePakListaStav in a SQL Server CE database. Three
' shared commands (read, insert, delete by package) are built and prepared on first use by their
' Podgotvi routine, then reused on every later call. CmdInicSite disposes and clears them so the
' next call builds them again. ZemiStr returns one package's rows either into a DataSet table or
' into an array of PakStavPolinja. The insert and the per-package delete run in a transaction
' passed in by the caller, while BrisiSiteZapisi empties the whole table with a command of its
' own.
Option Strict Off
Option Explicit On

Imports System.Data.SqlServerCe

Public Class BazaPakListaStavCE
    ''' <summary>
    ''' Name of the DataSet table that ZemiStr fills. Fill adds rows to a table of this name,
    ''' creating it if it is absent, so repeated calls append to it unless the caller clears it.
    ''' </summary>
    Public Shared ImeTabelaVoDataSet As String = "ePakListaStavCE"

    ''' <summary>
    ''' One line row. Kolic carries the Kolicina column; ZacuvajPakListaStav writes neither Br nor
    ''' AltKolic.
    ''' </summary>
    Public Structure PakStavPolinja
        Dim Br As Short
        'REDOSLEDOT KOLONA VO DATASET
        Dim Sifra_Oe As Int32
        Dim Broj_Pak As Int32

        Dim Sifra_Art As String
        Dim Kolic As Decimal
        Dim BarKodPak As String
        Dim Rbr As Int32

        Dim Paketi As Decimal
        Dim ImeArt As String
        Dim EdMera As String

        Dim SpecOzn As String

        Dim AltKolic As Decimal
    End Structure

    ''' <summary>
    ''' Shared by every caller of this class, so parameter values set by one call stay on the
    ''' command until the next call overwrites them.
    ''' </summary>
    Public Shared cmdZemiStrEden As SqlCeCommand 'SqlCeCommand
    Public Shared cmdZemiStrNiza As SqlCeCommand 'SqlCeCommand
    Public Shared cmdZacuvajPakListaStav As SqlCeCommand
    Public Shared cmdBrisiPakListaStav As SqlCeCommand

    ''' <summary>
    ''' Each Podgotvi routine exits early while its field is not Nothing, so this reset is the only
    ''' way to make them build a command anew against the current cn.
    ''' </summary>
    Public Shared Sub CmdInicSite()
        If cmdZemiStrEden IsNot Nothing Then cmdZemiStrEden.Dispose()
        cmdZemiStrEden = Nothing
        If cmdZemiStrNiza IsNot Nothing Then cmdZemiStrNiza.Dispose()
        cmdZemiStrNiza = Nothing

        If cmdZacuvajPakListaStav IsNot Nothing Then cmdZacuvajPakListaStav.Dispose()
        cmdZacuvajPakListaStav = Nothing
        If cmdBrisiPakListaStav IsNot Nothing Then cmdBrisiPakListaStav.Dispose()
        cmdBrisiPakListaStav = Nothing
    End Sub

#Region " SELECT STARI SITE PODATOCI "
    Public Shared Sub PodgotviZemiStrNiza()
        If Not cmdZemiStrNiza Is Nothing Then
            Exit Sub
        End If
        cmdZemiStrNiza = New SqlCeCommand()
        Try
            With cmdZemiStrNiza
                .Connection = cn
                .CommandType = CommandType.Text
                ' The left outer join keeps lines whose Sifra_Art has no eKatart row; for those
                ' lines ImeArt and EdMera come back null. The ? markers bind by position, in the
                ' order the parameters are added below.
                .CommandText = "Select Sifra_Oe, Broj_Pak, ePakListaStav.Sifra_Art, ePakListaStav.Kolicina, ePakListaStav.SpecOzn, " & _
                    "ePakListaStav.BarKodPak, ePakListaStav.Rbr, eKatart.ImeArt, eKatart.EdMera, ePakListaStav.Paketi " & _
                    "From ePakListaStav left outer join eKatart on ePakListaStav.Sifra_Art = eKatart.Sifra_Art " & _
                    "where ePakListaStav.Sifra_Oe=? and ePakListaStav.Broj_Pak=? "
                .Parameters.Clear()
                .Parameters.Add(New SqlCeParameter("Sifra_Oe", SqlDbType.SmallInt))
                .Parameters.Add(New SqlCeParameter("Broj_Pak", SqlDbType.Int)) 'numeric
                .Prepare()
            End With
        Catch caught As SqlCeException
            PrikaziCEGreska(caught)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the index of the last array element filled, so the row count is the result plus one:
    ''' with 3 rows i goes 0, 1, 2 and 2 is returned. No rows, an error or DataSet mode all give -1,
    ''' so in DataSet mode the result says nothing about success.
    ''' </summary>
    Public Shared Function ZemiStr(ByVal VratiVoDataSet As Boolean, ByVal Sif_Oe As String, ByVal Br_Pak As String, _
            ByRef StaSiteNiza() As PakStavPolinja, ByVal VoDataSet As DataSet) As Integer

        Dim dr As SqlCeDataReader
        Dim i As Integer = -1
        Dim sa As SqlCeDataAdapter
        PodgotviZemiStrNiza()
        Try
            With cmdZemiStrNiza
                .Parameters(0).Value = TxtVoInt(Sif_Oe)
                .Parameters(1).Value = TxtVoInt(Br_Pak)
                If VratiVoDataSet Then
                    sa = New SqlCeDataAdapter()
                    sa.SelectCommand = cmdZemiStrNiza
                    sa.Fill(VoDataSet, ImeTabelaVoDataSet)
                Else
                    dr = cmdZemiStrNiza.ExecuteReader()
                    i = -1
                    Do While dr.Read()
                        i = i + 1
                        ' The first row resizes the array to one element, dropping anything the
                        ' caller passed in; with no rows the caller's array is left as it was.
                        ReDim Preserve StaSiteNiza(i)
                        DodeliPolinja(StaSiteNiza(i), dr)
                    Loop
                    dr.Close()
                End If
            End With
        Catch caught As SqlCeException
            i = -1
            PrikaziCEGreska(caught)
        Catch ex As Exception
            i = -1
            MessageBox.Show(ex.GetBaseException.ToString + " " + ex.Message)
        Finally
            ZemiStr = i
        End Try
    End Function

    ''' <summary>
    ''' StaSite is ByRef because the structure is a value type, and a ByVal copy would leave the
    ''' array element empty.
    ''' </summary>
    Private Shared Sub DodeliPolinja(ByRef StaSite As PakStavPolinja, ByVal SqlRead As SqlCeDataReader)
        StaSite.Sifra_Oe = ObjVoInt(SqlRead("Sifra_Oe"))
        StaSite.Broj_Pak = ObjVoInt(SqlRead("Broj_Pak"))
        StaSite.Sifra_Art = ObjVoStr(SqlRead("Sifra_Art"))
        ' A null value from the reader becomes an empty string through ToString before conversion,
        ' which also covers ImeArt and EdMera on lines with no matching article.
        StaSite.Kolic = ObjVoDec(SqlRead("Kolicina").ToString())
        StaSite.BarKodPak = ObjVoStr(SqlRead("BarKodPak"))
        StaSite.Rbr = ObjVoInt(SqlRead("Rbr").ToString())
        ' Paketi and SpecOzn are read from the row. AltKolic and Br are never filled from it.
        StaSite.Paketi = ObjVoDec(SqlRead("Paketi").ToString())
        StaSite.ImeArt = ObjVoStr(SqlRead("ImeArt").ToString())
        StaSite.EdMera = ObjVoStr(SqlRead("EdMera").ToString())
        StaSite.SpecOzn = ObjVoStr(SqlRead("SpecOzn").ToString())
    End Sub
#End Region

#Region " INSERT NOV SIT ZAPIS "
    Private Shared Sub PodgotviZacuvajPakListaStav()
        If Not cmdZacuvajPakListaStav Is Nothing Then
            Exit Sub
        End If
        cmdZacuvajPakListaStav = New SqlCeCommand()
        Try
            With cmdZacuvajPakListaStav
                .Connection = cn
                .CommandType = CommandType.Text
                ' The eight markers take values by position, so the column list and the Parameters
                ' order in ZacuvajPakListaStav must stay aligned.
                .CommandText = "Insert ePakListaStav " & _
                    "(Sifra_Oe, Broj_Pak, " & _
                    "Sifra_Art, Kolicina, BarKodPak, Rbr, " & _
                    "SpecOzn, Paketi) " & _
                    "Values(?,?,?,?,?,?,?,?) "
                .Parameters.Clear()
                .Parameters.Add(New SqlCeParameter("Sifra_Oe", SqlDbType.SmallInt))
                .Parameters.Add(New SqlCeParameter("Broj_Pak", SqlDbType.Int)) 'numeric
                .Parameters.Add(New SqlCeParameter("Sifra_Art", SqlDbType.NVarChar))
                ' NVarChar parameters get explicit sizes (20 here, 40 and 30 below) so the
                ' prepared command has fixed lengths.
                .Parameters(2).Size = 20
                .Parameters.Add(New SqlCeParameter("Kolicina", SqlDbType.Decimal)) 'Decimal
                .Parameters.Add(New SqlCeParameter("BarKodPak", SqlDbType.NVarChar))
                .Parameters(4).Size = 40
                .Parameters.Add(New SqlCeParameter("Rbr", SqlDbType.SmallInt)) 'numeric

                .Parameters.Add(New SqlCeParameter("SpecOzn", SqlDbType.NVarChar, 30))
                .Parameters.Add(New SqlCeParameter("Paketi", SqlDbType.Decimal))
                .Prepare()
            End With
        Catch caught As SqlCeException
            PrikaziCEGreska(caught)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The caller owns the transaction and decides on commit or rollback. Only SqlCeException is
    ''' caught and turned into False; any other exception reaches the caller. StaSite is not changed
    ''' here.
    ''' </summary>
    Public Shared Function ZacuvajPakListaStav(ByVal sqlTransCE As SqlCeTransaction, ByRef StaSite As PakStavPolinja) As Boolean
        Dim vratiRez As Boolean = False
        PodgotviZacuvajPakListaStav()
        With cmdZacuvajPakListaStav
            ' Set on every call, because the shared command keeps whatever transaction the
            ' previous call gave it.
            .Transaction = sqlTransCE
            .Parameters(0).Value = StaSite.Sifra_Oe
            .Parameters(1).Value = StaSite.Broj_Pak
            .Parameters(2).Value = StaSite.Sifra_Art
            .Parameters(3).Value = StaSite.Kolic
            .Parameters(4).Value = StaSite.BarKodPak
            .Parameters(5).Value = StaSite.Rbr
            .Parameters(6).Value = StaSite.SpecOzn
            .Parameters(7).Value = StaSite.Paketi
            Try
                .ExecuteNonQuery()
                vratiRez = True
            Catch caught As SqlCeException
                PrikaziCEGreska(caught)
            End Try
        End With
        ZacuvajPakListaStav = vratiRez
    End Function
#End Region

#Region " DELETE SIT ZAPIS "
    Private Shared Sub PodgotviBrisiPakListaStav()
        If Not cmdBrisiPakListaStav Is Nothing Then
            Exit Sub
        End If
        cmdBrisiPakListaStav = New SqlCeCommand()
        Try
            With cmdBrisiPakListaStav
                .Connection = cn
                .CommandType = CommandType.Text
                .CommandText = "Delete ePakListaStav " & _
                    "Where Sifra_Oe = ? and Broj_Pak = ? "
                .Parameters.Clear()
                .Parameters.Add(New SqlCeParameter("Sifra_Oe", SqlDbType.SmallInt))
                .Parameters.Add(New SqlCeParameter("Broj_Pak", SqlDbType.Int))

                .Prepare()
            End With
        Catch caught As SqlCeException
            PrikaziCEGreska(caught)
        Catch ex As Exception
            MessageBox.Show(ex.GetBaseException.ToString + " " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Removes every line of one package. The affected-row count is not checked, so a package with
    ''' no lines still yields True.
    ''' </summary>
    Public Shared Function BrisiPakListaStav(ByVal sqlTransCE As SqlCeTransaction, ByVal Sifra_Oe As String, _
            ByVal Broj_Pak As String) As Boolean
        Dim vratiRez As Boolean = False
        PodgotviBrisiPakListaStav()
        With cmdBrisiPakListaStav
            .Transaction = sqlTransCE
            .Parameters(0).Value = TxtVoInt(Sifra_Oe)
            .Parameters(1).Value = TxtVoInt(Broj_Pak)
            Try
                .ExecuteNonQuery()
                vratiRez = True
            Catch caught As SqlCeException
                PrikaziCEGreska(caught)
            End Try
        End With
        BrisiPakListaStav = vratiRez
    End Function
#End Region

    ''' <summary>
    ''' Uses a one-off command with no transaction, disposed after running, and clears the table for
    ''' all units and packages. An empty table still yields True.
    ''' </summary>
    Public Shared Function BrisiSiteZapisi() As Boolean
        Dim vratiRez As Boolean = False

        Dim cmd As New SqlCeCommand()
        With cmd
            .Connection = cn
            .CommandType = CommandType.Text
            .CommandText = "DELETE FROM ePakListaStav"
            .Parameters.Clear()
            Try
                .ExecuteNonQuery()
                vratiRez = True
            Catch caught As SqlCeException
                PrikaziCEGreska(caught)
                vratiRez = False
            End Try
        End With
        cmd.Dispose()
        BrisiSiteZapisi = vratiRez
    End Function
End Class
