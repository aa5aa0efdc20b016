' Reads, inserts, deletes and renumbers the lines of an inventory list stored in the ePopListi
' table. Each line is keyed by Sifra_Oe, Broj_Lista and its order number Rbr. Each query runs
' through a shared SqlCeCommand that a private Podgotvi method builds and prepares against cn on
' first use and then reuses; CmdInicSite disposes them all so the next call rebuilds them. Readers
' copy each row into a PopListiPolinja through DodeliPolinja. Writes take the caller's
' SqlCeTransaction, so a caller can delete a line and then close the numbering gap with PomestiRbr
' inside one transaction that it commits.
Option Strict On
Option Explicit On 

Imports System.Data.SqlServerCe

Public Class BazaPopListiCE

    ''' <summary>
    ''' Shared across all callers, so every call reuses one instance and overwrites its parameter
    ''' values (and for writes its Transaction) before executing.
    ''' </summary>
    Public Shared cmdZemiStrEden As SqlCeCommand
    Public Shared cmdZemiStrNiza As SqlCeCommand
    Public Shared cmdZemiStrEdenArt As SqlCeCommand
    Public Shared cmdZacuvajPopListi As SqlCeCommand
    Public Shared cmdBrisiPopListi As SqlCeCommand
    Public Shared cmdBrisiPopListiEdenArt As SqlCeCommand
    Public Shared cmdZemiKartArt As SqlCeCommand


    ''' <summary>
    ''' One ePopListi row; Rbr is the line's position within the list given by Sifra_Oe and
    ''' Broj_Lista, and the multi-row query returns lines ordered by it.
    ''' </summary>
    Public Structure PopListiPolinja
        Public Sifra_Oe As Integer
        Public Broj_Lista As Integer
        Public Sifra_Art As String
        Public Kolic As Decimal
        Public PopisID As Integer
        Public Rbr As Integer
    End Structure

    ''' <summary>
    ''' Name of the DataTable that the DataSet form of ZemiStr fills; if the DataSet already has a
    ''' table of this name, the rows are added to it.
    ''' </summary>
    Public Shared ImeTabelaVoDataSet As String = "ePopListi"

    ''' <summary>
    ''' Disposes and clears each cached command so its Podgotvi method rebuilds it on the next call
    ''' against whatever cn is then; this is also the only way a new PrimiNepoznatiSifri value
    ''' reaches PodgotviZemiStrNiza.
    ''' </summary>
    Public Shared Sub CmdInicSite()
        If cmdZemiStrEden IsNot Nothing Then cmdZemiStrEden.Dispose()
        cmdZemiStrEden = Nothing
        If cmdZemiStrNiza IsNot Nothing Then cmdZemiStrNiza.Dispose()
        cmdZemiStrNiza = Nothing
        If cmdZemiStrEdenArt IsNot Nothing Then cmdZemiStrEdenArt.Dispose()
        cmdZemiStrEdenArt = Nothing
        If cmdZacuvajPopListi IsNot Nothing Then cmdZacuvajPopListi.Dispose()
        cmdZacuvajPopListi = Nothing
        If cmdBrisiPopListi IsNot Nothing Then cmdBrisiPopListi.Dispose()
        cmdBrisiPopListi = Nothing
        If cmdBrisiPopListiEdenArt IsNot Nothing Then cmdBrisiPopListiEdenArt.Dispose()
        cmdBrisiPopListiEdenArt = Nothing
        If cmdZemiKartArt IsNot Nothing Then cmdZemiKartArt.Dispose()
        cmdZemiKartArt = Nothing
    End Sub

    Private Shared Sub PodgotviZemiStrEden()
        ' The command is built only once. The field is assigned before the Try, so if setup
        ' throws, the half-built command stays in place and is reused until CmdInicSite clears it;
        ' every Podgotvi method below follows this pattern.
        If (Not cmdZemiStrEden Is Nothing) Then
            ' postoi veke
        Else
            ' treba da se pravi
            cmdZemiStrEden = New SqlCeCommand
            Try
                With cmdZemiStrEden
                    .Connection = cn
                    .CommandType = CommandType.Text
                    ' Values are matched to the ? marks by the order the parameters are added, so
                    ' Parameters(0) is Sifra_Oe and Parameters(1) is Broj_Lista.
                    .CommandText = "Select * From ePopListi Where Sifra_Oe=? and Broj_Lista=? "
                    .Parameters.Clear()
                    .Parameters.Add(New SqlCeParameter("Sifra_Oe", SqlDbType.SmallInt))
                    .Parameters.Add(New SqlCeParameter("Broj_Lista", SqlDbType.Int))
                    .Prepare()
                End With
            Catch sqlExc As SqlCeException
                PrikaziCEGreska(sqlExc)
            Catch exc As Exception
                MessageBox.Show(exc.Message)
            End Try
        End If

    End Sub

    Public Shared Sub PodgotviZemiStrNiza()
        If (Not cmdZemiStrNiza Is Nothing) Then
            ' postoi veke
        Else
            ' treba da se pravi
            cmdZemiStrNiza = New SqlCeCommand
            Try
                With cmdZemiStrNiza
                    .Connection = cn
                    .CommandType = CommandType.Text
                    ' The join is fixed when the command is first built. With "D", lines whose
                    ' Sifra_Art has no eKatArt row are kept, with null ImeArt and Pakuv; otherwise
                    ' the inner join drops them.
                    If PrimiNepoznatiSifri = "D" Then
                        ' Selects all six ePopListi columns that DodeliPolinja reads, plus ImeArt
                        ' and Pakuv, which only the DataSet path exposes; ORDER BY L.Rbr returns
                        ' the lines in list order.
                        .CommandText = "Select L.Sifra_Art, A.ImeArt, L.Kolic, A.ImaKomerc Pakuv, L.Rbr, L.Sifra_Oe, L.Broj_Lista, L.PopisID From ePopListi L Left Outer JOIN eKatArt A ON L.Sifra_Art=A.Sifra_Art WHERE L.Sifra_Oe=? and L.Broj_Lista=? ORDER BY L.Rbr"
                    Else
                        .CommandText = "Select L.Sifra_Art, A.ImeArt, L.Kolic, A.ImaKomerc Pakuv, L.Rbr, L.Sifra_Oe, L.Broj_Lista, L.PopisID From ePopListi L INNER JOIN eKatArt A ON L.Sifra_Art=A.Sifra_Art WHERE L.Sifra_Oe=? and L.Broj_Lista=? ORDER BY L.Rbr"
                    End If
                    .Parameters.Clear()
                    .Parameters.Add(New SqlCeParameter("Sifra_Oe", SqlDbType.SmallInt))
                    .Parameters.Add(New SqlCeParameter("Broj_Lista", SqlDbType.Int))
                    .Prepare()
                End With
            Catch sqlExc As SqlCeException
                PrikaziCEGreska(sqlExc)
            Catch exc As Exception
                MessageBox.Show(exc.Message)
            End Try
        End If
    End Sub

    Private Shared Sub PodgotviZemiStrEdnoOS()
        If (Not cmdZemiStrEdenArt Is Nothing) Then
            ' postoi veke
        Else
            ' treba da se pravi
            cmdZemiStrEdenArt = New SqlCeCommand
            Try
                With cmdZemiStrEdenArt
                    .Connection = cn
                    .CommandType = CommandType.Text
                    ' The third ? compares Rbr, and ZemiStrEdnoOS puts its Rbr argument into
                    ' Parameters(2) whatever name that parameter was given.
                    .CommandText = "Select * From ePopListi Where Sifra_Oe=? and Broj_Lista=? and Rbr=?"
                    .Parameters.Clear()
                    .Parameters.Add(New SqlCeParameter("Sifra_Oe", SqlDbType.SmallInt))
                    .Parameters.Add(New SqlCeParameter("Broj_Lista", SqlDbType.Int))
                    .Parameters.Add(New SqlCeParameter("Sifra_Art", SqlDbType.Int))
                    .Prepare()
                End With
            Catch sqlExc As SqlCeException
                PrikaziCEGreska(sqlExc)
            Catch exc As Exception
                MessageBox.Show(exc.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns True and fills PopListiSite from whichever row the reader yields first, since the
    ''' query has no ORDER BY. Returns False when the list has no lines or on any error, which is
    ''' shown to the user. Sif_Oe and Br_Lst arrive as text and pass through TxtVoInt before
    ''' binding.
    ''' </summary>
    Public Shared Function ZemiStr(ByVal Sif_Oe As String, ByVal Br_Lst As String, ByRef PopListiSite As PopListiPolinja) As Boolean
        Dim SqlRead As SqlCeDataReader
        Dim RezultatMetod As Boolean = False
        PodgotviZemiStrEden()
        Try
            With cmdZemiStrEden
                .Parameters(0).Value = TxtVoInt(Sif_Oe)
                .Parameters(1).Value = TxtVoInt(Br_Lst)
                SqlRead = .ExecuteReader()
            End With
            ' Only one row is read; any further lines of the list are ignored.
            If SqlRead.Read() = False Then
                RezultatMetod = False
            Else
                DodeliPolinja(PopListiSite, SqlRead)
                RezultatMetod = True
            End If
            SqlRead.Close()

        Catch sqlExc As SqlCeException
            RezultatMetod = False
            PrikaziCEGreska(sqlExc)
        Catch exc As Exception
            RezultatMetod = False
            MessageBox.Show(exc.GetBaseException.ToString & " " & exc.Message)
        End Try
        Return RezultatMetod
    End Function 'ZemiStr

    ''' <summary>
    ''' Works in two modes. With VratiVoDataSet, the prepared command fills the ImeTabelaVoDataSet
    ''' table of VoDataSet and the return value stays -1 even on success. Otherwise, rows are copied
    ''' into PopListiSiteNiza in Rbr order and the result is the index of the last element. For
    ''' example, three lines give indexes 0, 1, 2 and a return of 2, while no lines return -1 and
    ''' leave the array as passed.
    ''' </summary>
    Public Shared Function ZemiStr(ByVal VratiVoDataSet As Boolean, ByVal Sif_Oe As String, ByVal Br_Lst As String, ByRef PopListiSiteNiza() As PopListiPolinja, ByVal VoDataSet As DataSet) As Integer
        Dim BrojRec As Integer = -1
        Dim SqlRead As SqlCeDataReader = Nothing
        PodgotviZemiStrNiza()
        Try
            With cmdZemiStrNiza
                .Parameters(0).Value = TxtVoInt(Sif_Oe)
                .Parameters(1).Value = TxtVoInt(Br_Lst)
            End With
            If VratiVoDataSet Then
                Dim daSite As New SqlCeDataAdapter
                ' The adapter runs the same prepared command, so the parameter values bound just
                ' above apply to the fill.
                daSite.SelectCommand = cmdZemiStrNiza
                daSite.Fill(VoDataSet, ImeTabelaVoDataSet)
            Else
                SqlRead = cmdZemiStrNiza.ExecuteReader()
                BrojRec = -1
                While (SqlRead.Read() = True)
                    BrojRec += 1
                    ' ReDim Preserve grows the array by one per row and keeps earlier entries; a
                    ' larger array passed in ends up shrunk to exactly the rows read once any row
                    ' arrives.
                    ReDim Preserve PopListiSiteNiza(BrojRec)
                    DodeliPolinja(PopListiSiteNiza(BrojRec), SqlRead)
                End While
                SqlRead.Close()
            End If
        Catch sqlExc As SqlCeException
            ' On error -1 is returned, but PopListiSiteNiza may already hold the rows read before
            ' the failure.
            BrojRec = -1
            PrikaziCEGreska(sqlExc)
        Catch exc As Exception
            BrojRec = -1
            MessageBox.Show(exc.GetBaseException.ToString & " " & exc.Message)
        Finally
            ' Closes the reader only when an exception left it open; after a normal read it is
            ' already closed, and in DataSet mode it is Nothing.
            If Not SqlRead Is Nothing AndAlso Not SqlRead.IsClosed Then SqlRead.Close()
        End Try
        Return BrojRec
    End Function 'ZemiStr

    ''' <summary>
    ''' Like the single-row ZemiStr, but narrowed to the line with the given Rbr. Returns True with
    ''' PopListiSite filled when that line exists, and False when no line has that Rbr or on error.
    ''' </summary>
    Public Shared Function ZemiStrEdnoOS(ByVal Sif_Oe As String, ByVal Br_Lst As String, ByVal Rbr As Integer, ByRef PopListiSite As PopListiPolinja) As Boolean
        Dim SqlRead As SqlCeDataReader
        Dim RezultatMetod As Boolean = False
        PodgotviZemiStrEdnoOS()
        Try
            With cmdZemiStrEdenArt
                .Parameters(0).Value = TxtVoInt(Sif_Oe)
                .Parameters(1).Value = TxtVoInt(Br_Lst)
                .Parameters(2).Value = Rbr
                SqlRead = .ExecuteReader()
            End With
            If SqlRead.Read() = False Then
                RezultatMetod = False
            Else
                DodeliPolinja(PopListiSite, SqlRead)
                RezultatMetod = True
            End If
            SqlRead.Close()

        Catch sqlExc As SqlCeException
            RezultatMetod = False
            PrikaziCEGreska(sqlExc)
        Catch exc As Exception
            RezultatMetod = False
            MessageBox.Show(exc.GetBaseException.ToString & " " & exc.Message)
        End Try
        Return RezultatMetod
    End Function 'ZemiStrEdnoOS


    ''' <summary>
    ''' Copies one reader row into the structure by column name, so it serves both the Select *
    ''' queries and the joined query, which lists the same six columns. Sifra_Art is trimmed of
    ''' padding, and PopisID and Rbr are passed to ObjVoInt as text rather than as the raw object.
    ''' </summary>
    Private Shared Sub DodeliPolinja(ByRef PopListiSite As PopListiPolinja, ByVal SqlRead As SqlCeDataReader)
        With PopListiSite
            .Sifra_Oe = ObjVoInt(SqlRead("Sifra_Oe"))
            .Broj_Lista = ObjVoInt(SqlRead("Broj_Lista"))
            .Sifra_Art = ObjVoStr(SqlRead("Sifra_Art")).Trim
            .Kolic = ObjVoDec(SqlRead("Kolic"))
            .PopisID = ObjVoInt(SqlRead("PopisID").ToString)
            .Rbr = ObjVoInt(SqlRead("Rbr").ToString)
        End With
    End Sub

    Private Shared Sub PodgotviZacuvajPopListi()
        If (Not cmdZacuvajPopListi Is Nothing) Then
            ' postoi veke
        Else
            ' treba da se pravi
            cmdZacuvajPopListi = New SqlCeCommand
            Try
                With cmdZacuvajPopListi
                    .Connection = cn
                    .CommandType = CommandType.Text
                    ' The column list and the six ? marks line up with Parameters(0) to (5) in the
                    ' order added; ZacuvajPopListi fills them by index in that same order.
                    .CommandText = "Insert ePopListi (Sifra_Oe, Broj_Lista, Sifra_Art,Kolic, PopisID, Rbr) Values(?,?,?,?,?,?) "
                    .Parameters.Clear()
                    .Parameters.Add(New SqlCeParameter("Sifra_Oe", SqlDbType.SmallInt))
                    .Parameters.Add(New SqlCeParameter("Broj_Lista", SqlDbType.Int))
                    .Parameters.Add(New SqlCeParameter("Sifra_Art", SqlDbType.NVarChar, 20))
                    .Parameters.Add(New SqlCeParameter("Kolic", SqlDbType.Decimal))
                    .Parameters.Add(New SqlCeParameter("PopisID", SqlDbType.Int))
                    .Parameters.Add(New SqlCeParameter("Rbr", SqlDbType.Int))

                    .Prepare()
                End With
            Catch sqlExc As SqlCeException
                PrikaziCEGreska(sqlExc)
            Catch exc As Exception
                MessageBox.Show(exc.Message)
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Inserts one line as given, Rbr included, inside sqlTransCE; nothing here checks whether that
    ''' Rbr is already used in the list. Returns True on success and False after showing a
    ''' SqlCeException; any other exception reaches the caller.
    ''' </summary>
    Public Shared Function ZacuvajPopListi(ByVal sqlTransCE As SqlCeTransaction, ByRef PopListiSite As PopListiPolinja) As Boolean
        Dim RezultatMetod As Boolean = False
        PodgotviZacuvajPopListi()
        With cmdZacuvajPopListi
            ' Set on every call because the command is shared; otherwise a previous caller's
            ' transaction would stay attached.
            .Transaction = sqlTransCE
            .Parameters(0).Value = PopListiSite.Sifra_Oe
            .Parameters(1).Value = PopListiSite.Broj_Lista
            .Parameters(2).Value = PopListiSite.Sifra_Art
            .Parameters(3).Value = PopListiSite.Kolic
            .Parameters(4).Value = PopListiSite.PopisID
            .Parameters(5).Value = PopListiSite.Rbr
            Try
                .ExecuteNonQuery()
                RezultatMetod = True
            Catch sqlExc As SqlCeException
                PrikaziCEGreska(sqlExc)

            End Try
        End With
        Return RezultatMetod
    End Function

    Private Shared Sub PodgotviBrisiPopListi()
        If (Not cmdBrisiPopListi Is Nothing) Then
            ' postoi veke
        Else
            ' treba da se pravi
            cmdBrisiPopListi = New SqlCeCommand
            Try
                With cmdBrisiPopListi
                    .Connection = cn
                    .CommandType = CommandType.Text
                    ' Removes every line of one list in a single statement.
                    .CommandText = "Delete ePopListi Where Sifra_Oe = ? and Broj_Lista = ? "
                    .Parameters.Clear()
                    .Parameters.Add(New SqlCeParameter("Sifra_Oe", SqlDbType.SmallInt))
                    .Parameters.Add(New SqlCeParameter("Broj_Lista", SqlDbType.Int))
                    .Prepare()
                End With
            Catch sqlExc As SqlCeException
                PrikaziCEGreska(sqlExc)
            Catch exc As Exception
                MessageBox.Show(exc.GetBaseException.ToString & " " & exc.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Deletes all lines of the list Sifra_Oe/Broj_Lista inside sqlTransCE and returns True even
    ''' when the list was already empty. Only a SqlCeException gives False; other exceptions
    ''' propagate.
    ''' </summary>
    Public Shared Function BrisiPopListi(ByVal sqlTransCE As SqlCeTransaction, ByVal Sifra_Oe As String, ByVal Broj_Lista As String, ByVal wSitPopListi() As PopListiPolinja) As Boolean
        Dim RezultatMetod As Boolean = False
        PodgotviBrisiPopListi()
        With cmdBrisiPopListi
            .Transaction = sqlTransCE
            .Parameters(0).Value = TxtVoInt(Sifra_Oe)
            .Parameters(1).Value = TxtVoInt(Broj_Lista)
            Try
                .ExecuteNonQuery()
                RezultatMetod = True
            Catch sqlExc As SqlCeException
                PrikaziCEGreska(sqlExc)
            End Try
        End With
        Return RezultatMetod
    End Function 'BrisiPopListi

    Private Shared Sub PodgotviBrisiPopListiEdnoOS()
        If (Not cmdBrisiPopListiEdenArt Is Nothing) Then
            ' postoi veke
        Else
            ' treba da se pravi
            cmdBrisiPopListiEdenArt = New SqlCeCommand
            Try
                With cmdBrisiPopListiEdenArt
                    .Connection = cn
                    .CommandType = CommandType.Text
                    ' Matches by Rbr, not by article code; BrisiPopListiEdnoOs places its Rbr
                    ' argument in Parameters(2).
                    .CommandText = "Delete ePopListi Where Sifra_Oe = ? and Broj_Lista = ? and Rbr=?"
                    .Parameters.Clear()
                    .Parameters.Add(New SqlCeParameter("Sifra_Oe", SqlDbType.SmallInt))
                    .Parameters.Add(New SqlCeParameter("Broj_Lista", SqlDbType.Int))
                    .Parameters.Add(New SqlCeParameter("Sifra_Art", SqlDbType.Int))
                    .Prepare()
                End With
            Catch sqlExc As SqlCeException
                PrikaziCEGreska(sqlExc)
            Catch exc As Exception
                MessageBox.Show(exc.GetBaseException.ToString & " " & exc.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Deletes one line by Rbr inside sqlTransCE. Returns True also when no row matched.
    ''' </summary>
    Public Shared Function BrisiPopListiEdnoOs(ByVal sqlTransCE As SqlCeTransaction, ByVal Sifra_Oe As String, ByVal Broj_Lista As String, ByVal Rbr As Integer) As Boolean
        Dim RezultatMetod As Boolean = False
        PodgotviBrisiPopListiEdnoOS()
        With cmdBrisiPopListiEdenArt
            .Transaction = sqlTransCE
            .Parameters(0).Value = TxtVoInt(Sifra_Oe)
            .Parameters(1).Value = TxtVoInt(Broj_Lista)
            .Parameters(2).Value = Rbr
            Try
                .ExecuteNonQuery()
                RezultatMetod = True
            Catch sqlExc As SqlCeException
                PrikaziCEGreska(sqlExc)
            End Try
        End With
        Return RezultatMetod
    End Function

    ''' <summary>
    ''' Moves the lines after Rbr up by one inside sqlTransCE, as the grid does when a row is removed.
    ''' </summary>
    Public Shared Function PomestiRbr(ByVal sqlTransCE As SqlCeTransaction, ByVal Sifra_Oe As String, ByVal Broj_Lista As String, ByVal Rbr As Integer) As Boolean
        Dim RezultatMetod As Boolean = False
        ' Built and disposed on each call rather than cached like the others. Its parameters are
        ' added together with their values, so their types come from those values.
        Dim cmdPomesti As New SqlCeCommand
        With cmdPomesti
            .Connection = cn
            .Transaction = sqlTransCE
            .CommandType = CommandType.Text
            .CommandText = "Update ePopListi Set Rbr = Rbr - 1 Where Sifra_Oe = ? and Broj_Lista = ? and Rbr > ?"
            .Parameters.Add("Sifra_Oe", TxtVoInt(Sifra_Oe))
            .Parameters.Add("Broj_Lista", TxtVoInt(Broj_Lista))
            .Parameters.Add("Rbr", Rbr)
            Try
                .ExecuteNonQuery()
                RezultatMetod = True
            Catch sqlExc As SqlCeException
                PrikaziCEGreska(sqlExc)
            End Try
        End With
        cmdPomesti.Dispose()
        Return RezultatMetod
    End Function

    ''' <summary>
    ''' Empties ePopListi of every list at once, without a transaction, and returns True even when
    ''' the table was already empty. Only a SqlCeException is caught.
    ''' </summary>
    Public Shared Function BrisiSiteZapisi() As Boolean
        Dim RezultatMetod As Boolean = False
        Dim cmdZapisi As New SqlCeCommand
        With cmdZapisi
            .Connection = cn
            .CommandType = CommandType.Text
            .CommandText = "DELETE FROM ePopListi"
            .Parameters.Clear()
            Try
                .ExecuteNonQuery()
                RezultatMetod = True
            Catch sqlExc As SqlCeException
                PrikaziCEGreska(sqlExc)
                RezultatMetod = False
            End Try
        End With
        cmdZapisi.Dispose()
        Return RezultatMetod
    End Function 'BrisiSiteZapisi

End Class
