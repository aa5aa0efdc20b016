' Reads, inserts and deletes rows of the eABarKod table in a SQL Server CE database over the
' shared connection modPrv.cn, joining each row to eKatart to pick up the article name. The lookup
' by Nom, the insert and the delete for one article go through commands that are built and
' prepared on first use and then kept in shared fields by the Podgotvi helpers. The other queries
' build a new command on every call. Results come back as one ABarPolinja filled by DodeliPolinja,
' as a growing array, or as rows in the DataSet table named by ImeTabelaVoDataSet. Errors are
' shown in message boxes and turned into False or -1 rather than being rethrown.
Option Strict On
Option Explicit On

Imports System.Data.SqlServerCe
Imports VB=Microsoft.VisualBasic

Public Class BazaABarKodCE
    ''' <summary>
    ''' Holds one joined row: article code, barcode value and article name. DodeliPolinja fills it
    ''' with trimmed values.
    ''' </summary>
    Public Structure ABarPolinja 'Mora da odgovara na Polinja.NazivPP.Vo Dataset
        Dim Sifra_Art As String
        Dim Nom As String
        Dim ImeArt As String
    End Structure

#Region "Cmd"
    ''' <summary>
    ''' Cached commands that stay Nothing until their Podgotvi helper first builds them. They keep
    ''' the connection they were created with.
    ''' </summary>
    Public Shared cmdZemiStrEden As SqlCeCommand
    Public Shared cmdZacuvajABarKod As SqlCeCommand
    Public Shared cmdBrisiBarKodEdenArt As SqlCeCommand

#End Region 'Cmd

    ''' <summary>
    ''' Name of the DataSet table that every Fill call in this class creates or appends to.
    ''' </summary>
    Public Shared ImeTabelaVoDataSet As String = "ABarKod"

    ''' <summary>
    ''' Disposes and clears all cached commands, so the next call to each public method rebuilds its
    ''' command against the current modPrv.cn.
    ''' </summary>
    Public Shared Sub CmdInicSite()
        If cmdZemiStrEden IsNot Nothing Then cmdZemiStrEden.Dispose()
        cmdZemiStrEden = Nothing
        If cmdZacuvajABarKod IsNot Nothing Then cmdZacuvajABarKod.Dispose()
        cmdZacuvajABarKod = Nothing
        If cmdBrisiBarKodEdenArt IsNot Nothing Then cmdBrisiBarKodEdenArt.Dispose()
        cmdBrisiBarKodEdenArt = Nothing
    End Sub

    ''' <summary>
    ''' Builds the lookup-by-Nom command only once, and returns at once while the field is already
    ''' set.
    ''' </summary>
    Private Shared Sub PodgotviZemiStrEden()
        If Not cmdZemiStrEden Is Nothing Then Exit Sub
        cmdZemiStrEden = New SqlCeCommand()
        Try
            With cmdZemiStrEden
                .Connection = modPrv.cn
                .CommandType = CommandType.Text
                .CommandText = "Select A.Sifra_Art, A.Nom, K.ImeArt From eABarKod A Inner Join eKatart K On K.Sifra_art = A.Sifra_art Where A.Nom=?"
                .Parameters.Clear()
                .Parameters.Add(New SqlCeParameter("Nom", SqlDbType.NVarChar))
                ' Sets the length of the NVarChar parameter to 50 before Prepare, so the prepared
                ' command has a fixed parameter size.
                .Parameters.Item(0).Size = 50
                .Prepare()
            End With
        Catch oExc As SqlCeException
            UnvCE.PrikaziCEGreska(oExc)
        Catch ex As Exception
            MessageBox.Show(ex.GetBaseException.ToString & " " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True and fills AbarSite from the first matching row. It returns False if nothing
    ''' matches or an error occurs, and in either case AbarSite is left as the caller passed it.
    ''' </summary>
    Public Shared Function ZemiStr(ByVal Nom As String, _
                         ByRef AbarSite As ABarPolinja) As Boolean
        Dim oRead As SqlCeDataReader
        Const conVratiVoDataSet As Boolean = False

        ZemiStr = False

        PodgotviZemiStrEden()
        Try
            With cmdZemiStrEden
                .Parameters.Item(0).Value = Nom
                ' SingleRow tells the provider that only the first row is wanted, which matches
                ' the single Read below.
                oRead = .ExecuteReader(CommandBehavior.SingleRow)
            End With

            '-------------------------
            If oRead.Read Then
                DodeliPolinja(AbarSite, oRead)
                ZemiStr = True
            End If
            oRead.Close()

        Catch oExc As SqlCeException
            UnvCE.PrikaziCEGreska(oExc)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' In DataSet mode it fills the DataSet and returns -1 even on success. Otherwise it returns
    ''' the index of the last array element: for three rows, i goes 0, 1, 2 and the result is 2 with
    ''' an array of length 3. A result of -1 means no rows or an error, and with no rows the array
    ''' is not touched.
    ''' </summary>
    Private Shared Function ZemiStr(ByVal VratiVoDataSet As Boolean, _
                  ByVal Nom As String, ByVal MaxZapisi As Integer, _
                  ByRef ABarSiteNiza() As ABarPolinja, ByRef VoDataSet As System.Data.DataSet) As Integer
        Dim cmd As SqlCeCommand
        Dim oRead As SqlCeDataReader
        Dim i As Integer = -1

        cmd = New SqlCeCommand
        Try
            With cmd
                .Connection = modPrv.cn
                .CommandType = CommandType.Text
                .CommandText = "Select A.Sifra_Art, A.Nom, K.ImeArt From eABarKod A Inner Join eKatart K On K.Sifra_art = A.Sifra_art Where A.Nom=?"
                .Parameters.Clear()
                ' Unlike the cached command, the parameter type here is taken from the string
                ' value, with no fixed size.
                .Parameters.Add("Nom", Nom)
            End With

            If VratiVoDataSet Then 'Polni go VoDataSet
                '---vo dataset-----
                Dim adapter As New SqlCeDataAdapter
                adapter.SelectCommand = cmd
                adapter.Fill(VoDataSet, ImeTabelaVoDataSet)
                '------------------
            Else
                '---vo niza--------
                oRead = cmd.ExecuteReader
                i = -1
                Do While oRead.Read
                    i = i + 1
                    ' Grows the array by one for each row read, copying the earlier elements each
                    ' time.
                    ReDim Preserve ABarSiteNiza(i)
                    DodeliPolinja(ABarSiteNiza(i), oRead)
                Loop
                oRead.Close()
                '------------------
            End If

        Catch oExc As SqlCeException
            i = -1
            UnvCE.PrikaziCEGreska(oExc)
        Catch ex As Exception
            i = -1
            MessageBox.Show(ex.Message)
        End Try

        ZemiStr = i
    End Function

    ''' <summary>
    ''' Looks up by article code instead of barcode. If the article has several barcodes, only the
    ''' first row returned is used.
    ''' </summary>
    Public Shared Function ZemiStrArt(ByVal Sifra_Art As String, _
                                ByRef AbarSite As ABarPolinja) As Boolean
        Dim cmd As SqlCeCommand
        Dim oRead As SqlCeDataReader = Nothing
        Const conVratiVoDataSet As Boolean = False

        ZemiStrArt = False

        cmd = New SqlCeCommand
        Try
            With cmd
                .Connection = modPrv.cn
                .CommandType = CommandType.Text
                .CommandText = "Select A.Sifra_Art, A.Nom, K.ImeArt From eABarKod A Inner Join eKatart K On K.Sifra_art = A.Sifra_art Where A.Sifra_Art=?"
                .Parameters.Clear()
                .Parameters.Add("Sifra_art", Sifra_Art)
            End With

            '-------------------------
            oRead = cmd.ExecuteReader
            If Not oRead.Read Then
                ZemiStrArt = False
            Else
                DodeliPolinja(AbarSite, oRead)
                ZemiStrArt = True
            End If
            oRead.Close()
        Catch ex As Exception
            ZemiStrArt = False
            MessageBox.Show(ex.GetBaseException.ToString & " " & ex.Message)
        Finally
            ' Runs on success and on error alike, so the reader is closed and the command disposed
            ' even when ExecuteReader or Read throws.
            If Not oRead Is Nothing Then oRead.Close()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Same contract as the private ZemiStr, keyed on Sifra_Art: -1 in DataSet mode, for no rows,
    ''' or on error; otherwise the last filled index.
    ''' </summary>
    Private Shared Function ZemiStrArt(ByVal VratiVoDataSet As Boolean, _
             ByVal Sifra_art As String, ByVal MaxZapisi As Integer, _
             ByRef ABarSiteNiza() As ABarPolinja, ByRef VoDataSet As System.Data.DataSet) As Integer
        Dim cmd As SqlCeCommand
        Dim oRead As SqlCeDataReader
        Dim i As Integer = -1

        cmd = New SqlCeCommand

        Try
            With cmd
                .Connection = modPrv.cn
                .CommandType = CommandType.Text
                .CommandText = "Select A.Sifra_Art, A.Nom, K.ImeArt From eABarKod A Inner Join eKatart K On K.Sifra_art = A.Sifra_art Where A.Sifra_Art=?"
                .Parameters.Clear()
                .Parameters.Add("Sifra_art", Sifra_art)
            End With

            If VratiVoDataSet Then 'Polni go VoDataSet
                '---vo dataset-----
                Dim adapter As New SqlCeDataAdapter
                adapter.SelectCommand = cmd
                adapter.Fill(VoDataSet, ImeTabelaVoDataSet)
                '------------------
            Else
                '---vo niza--------
                oRead = cmd.ExecuteReader
                i = -1
                Do While oRead.Read
                    i = i + 1
                    ReDim Preserve ABarSiteNiza(i)

                    DodeliPolinja(ABarSiteNiza(i), oRead)
                Loop
                oRead.Close()
                '------------------
            End If

        Catch oExc As SqlCeException
            i = -1
            UnvCE.PrikaziCEGreska(oExc)
        Catch ex As Exception
            i = -1
            MessageBox.Show(ex.Message)
        End Try

        ZemiStrArt = i
    End Function
    '--------------------------------------------------------------
    Private Shared Sub DodeliPolinja(ByRef ABarSite As ABarPolinja, ByVal SqlRead As SqlCeDataReader)
        ABarSite.Sifra_Art = Konv.ObjVoStr(SqlRead.Item("Sifra_Art")).Trim
        ABarSite.Nom = Convert.ToString(SqlRead.Item("Nom")).Trim
        ABarSite.ImeArt = Konv.ObjVoStr(SqlRead.Item("ImeArt")).Trim
    End Sub
    ''' <summary>
    ''' Builds and prepares the insert once. Parameter lengths are 20 for the article code and 50
    ''' for the barcode, the same as in the other prepared commands.
    ''' </summary>
    Private Shared Sub PodgotviZacuvajABarKod()
        If Not cmdZacuvajABarKod Is Nothing Then Exit Sub
        cmdZacuvajABarKod = New SqlCeCommand
        Try
            With cmdZacuvajABarKod
                .Connection = modPrv.cn
                .CommandType = CommandType.Text
                .CommandText = "Insert eABarKod (Sifra_Art, Nom) Values(?,?) "
                .Parameters.Clear()
                .Parameters.Add(New SqlCeParameter("Sifra_Art", SqlDbType.NVarChar))
                .Parameters.Item(0).Size = 20
                .Parameters.Add(New SqlCeParameter("Nom", SqlDbType.NVarChar))
                .Parameters.Item(1).Size = 50
                .Prepare()
            End With

        Catch oExc As SqlCeException
            UnvCE.PrikaziCEGreska(oExc)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only Sifra_Art and Nom are written, and ImeArt is ignored. It returns True only when
    ''' ExecuteNonQuery finishes without an exception.
    ''' </summary>
    Public Shared Function ZacuvajABarKod(ByVal ObjSite As ABarPolinja) As Boolean
        Dim b As Boolean = False
        PodgotviZacuvajABarKod()

        With cmdZacuvajABarKod
            .Parameters.Item(0).Value = ObjSite.Sifra_Art
            .Parameters.Item(1).Value = ObjSite.Nom
            Try
                .ExecuteNonQuery()
                b = True
            Catch ex As SqlCeException
                ' Shows which code and barcode pair failed before the SQL CE error details.
                MessageBox.Show("Nov ABarKod " & ObjSite.Sifra_Art & "/" & ObjSite.Nom)
                UnvCE.PrikaziCEGreska(ex)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End With

        Return b
    End Function

    ''' <summary>
    ''' Removes every barcode row with no filter, and returns True when the statement runs without
    ''' error.
    ''' </summary>
    Public Shared Function BrisiSiteZapisi() As Boolean
        Dim cmd As SqlCeCommand
        Dim b As Boolean = False
        cmd = New SqlCeCommand
        With cmd
            .Connection = modPrv.cn
            .CommandType = CommandType.Text
            .CommandText = "DELETE FROM eABarKod"
            .Parameters.Clear()
            Try
                .ExecuteNonQuery()
                b = True
            Catch ex As SqlCeException
                UnvCE.PrikaziCEGreska(ex)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End With
        cmd.Dispose()
        Return b
    End Function

    ''' <summary>
    ''' Fills the ImeTabelaVoDataSet table sorted by article and then by barcode, appending if the
    ''' table already exists. It returns True on success and False, the function's default value,
    ''' when a SqlCeException is caught. Other exceptions are not caught here.
    ''' </summary>
    Public Shared Function PreglABarKod(ByVal VoDataSet As System.Data.DataSet) As Boolean
        Dim cmd As New SqlCeCommand

        With cmd
            .Connection = modPrv.cn
            .CommandType = CommandType.Text
            .CommandText = "Select A.Sifra_Art, K.ImeArt, A.Nom " & _
             "From eABarKod A INNER JOIN eKatArt K ON A.Sifra_Art=K.Sifra_Art " & _
             "ORDER BY A.Sifra_Art, A.Nom"
            Try
                Dim adapter As New SqlCeDataAdapter
                adapter.SelectCommand = cmd
                adapter.Fill(VoDataSet, ImeTabelaVoDataSet)
                PreglABarKod = True
            Catch ex As SqlCeException
                MessageBox.Show(ex.Message)
            End Try
        End With

        cmd.Dispose()
    End Function


    ''' <summary>
    ''' Builds and prepares the per-article delete once. This constructor overload sets the
    ''' 20-character size directly.
    ''' </summary>
    Private Shared Sub PodgotviBrisiZaEdenArt()
        If Not cmdBrisiBarKodEdenArt Is Nothing Then Exit Sub
        cmdBrisiBarKodEdenArt = New SqlCeCommand()
        Try
            With cmdBrisiBarKodEdenArt
                .Connection = modPrv.cn
                .CommandType = CommandType.Text
                .CommandText = "Delete From eABarKod WHERE Sifra_Art=? "
                .Parameters.Clear()
                .Parameters.Add(New SqlCeParameter("Sifra_Art", SqlDbType.NVarChar, 20))
                .Prepare()
            End With
        Catch oExc As SqlCeException
            UnvCE.PrikaziCEGreska(oExc)
        Catch ex As Exception
            MessageBox.Show(ex.GetBaseException.ToString & " " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes all barcodes of one article. It returns True even when no row matched, because the
    ''' count from ExecuteNonQuery is not checked.
    ''' </summary>
    Public Shared Function BrisiBarKodZaEdenArt(ByVal Sifra_Art As String) As Boolean
        Dim b As Boolean = False
        PodgotviBrisiZaEdenArt()
        With cmdBrisiBarKodEdenArt
            .Parameters.Item(0).Value = Sifra_Art
            Try
                .ExecuteNonQuery()
                b = True
            Catch ex As SqlCeException
                MessageBox.Show("Brisi ABarKod za " & Sifra_Art)
                UnvCE.PrikaziCEGreska(ex)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End With
        Return b
    End Function

End Class
