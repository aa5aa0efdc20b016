' Saves a packing list header and its item rows to SQL Server. ZacuvajPakLista connects, asks
' sp_Sleden_Broj_PakLista for the next document number and stores it in the header. It then runs
' sp_ZacuvajPakLista once and sp_ZacuvajPakListaStav once per item, all inside one transaction and
' through one shared SqlCommand. ParamKluc gives every call the same key parameters (Sifra_oe,
' Mesto_Pak, Sifra_Pak 2 and Broj_Pak), which links the items to their header. The transaction
' commits only if both steps succeed; otherwise it rolls back and the connection is reset. Errors
' are shown with MsgBox, and callers receive only a Boolean.
Option Explicit On 
Imports WMobMagDOB5.Konv
Public Class BazaPakLista

    ''' <summary>
    ''' Returns True only after the header and every item are committed. After a successful connect,
    ''' ZatvoriServerSQL runs on every path, with the same OpcDrziKonekcija flag that was given to
    ''' KonektirajSeServer.
    ''' </summary>
    Public Shared Function ZacuvajPakLista(ByVal wPakLista As BazaPakListaCE.PakListaPolinja, ByVal SiteStavki() As BazaPakListaStavCE.PakStavPolinja, ByVal BrKopii As String, ByVal OpcDrziKonekcija As Boolean) As Boolean
        Dim cn As SqlClient.SqlConnection
        Dim OK_Dodadena_PakLista As Boolean = False
        Dim wBrojDok As Integer
        Dim wPorakaGreska As String
        If KonektirajSeServer(cn, OpcDrziKonekcija) = False Then
            Return False
        End If
        ' The number is fetched before the transaction begins, so NajdiNarBrPak's command is given
        ' no Transaction.
        If NajdiNarBrPak(cn, wPakLista, wBrojDok, wPorakaGreska) = False Then
            MsgBox("Ne mozam da najdam sleden broj na PAKLISTA")
            ResetKonekcijaSQL()
        Else
            ' Must be set before DodajPakLista, because ParamKluc reads Broj_Pak from this object
            ' for the header and for each item.
            wPakLista.Broj_Pak = wBrojDok


            Dim sqlTrans As SqlClient.SqlTransaction
            Try
                sqlTrans = cn.BeginTransaction()
                Dim MojCmd As New SqlClient.SqlCommand
                ' Items are written only after the header insert succeeds. Both callees reuse
                ' MojCmd, and each one clears its parameters before adding its own.
                If DodajPakLista(cn, sqlTrans, MojCmd, wPakLista, BrKopii) Then
                    OK_Dodadena_PakLista = DodajStavki(cn, sqlTrans, MojCmd, wPakLista, SiteStavki)
                End If

                If OK_Dodadena_PakLista Then
                    sqlTrans.Commit()
                Else
                    Try
                        ' The rollback sits in an empty Try so that a rollback failure cannot skip
                        ' the connection reset below.
                        sqlTrans.Rollback()
                    Catch
                    End Try
                    ResetKonekcijaSQL()
                End If
            Catch ex As Exception
                OK_Dodadena_PakLista = False
                Try
                    ' If BeginTransaction itself threw, sqlTrans is still Nothing, and the empty
                    ' Catch absorbs the resulting error.
                    sqlTrans.Rollback()
                Catch
                End Try
                MsgBox(ex.Message & ex.GetType.ToString)
                ResetKonekcijaSQL()
            End Try
        End If
        ZatvoriServerSQL(False, OpcDrziKonekcija)

        Return OK_Dodadena_PakLista


    End Function

    ''' <summary>
    ''' Inserts the header. Customer, external number and vehicle are always sent as NULL, and
    ''' MaxObidi is fixed at 1. Failures become a message and a False result instead of an
    ''' exception.
    ''' </summary>
    Private Shared Function DodajPakLista(ByVal cnTemp As SqlClient.SqlConnection, ByVal sqlTrans As SqlClient.SqlTransaction, ByVal MojCmd As SqlClient.SqlCommand, ByVal wPakLista As BazaPakListaCE.PakListaPolinja, ByVal BrKopii As String) As Boolean
        Dim OK_DodadenaPakLista As Boolean = False
        Dim MyEx As Exception

        Try

            With MojCmd
                .CommandType = CommandType.StoredProcedure
                .CommandText = "sp_ZacuvajPakLista"
                .Connection = cnTemp
                .Transaction = sqlTrans
                .Parameters.Clear()

                ParamKluc(MojCmd, wPakLista)
                .Parameters.Add(New SqlClient.SqlParameter("@Datum", wPakLista.Datum))
                ' A Broj_Rabn of 0 means "none" and is sent as NULL; any other value, for example
                ' 15, is passed unchanged.
                .Parameters.Add(New SqlClient.SqlParameter("@Broj_RabN", IIf(wPakLista.Broj_Rabn = 0, DBNull.Value, wPakLista.Broj_Rabn)))
                .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Kup", DBNull.Value))
                .Parameters.Add(New SqlClient.SqlParameter("@Ext_Broj", DBNull.Value))
                .Parameters.Add(New SqlClient.SqlParameter("@Vozilo", DBNull.Value))
                .Parameters.Add(New SqlClient.SqlParameter("@MaxObidi", 1))
                ' An empty or all-space BrKopii sends NULL; any other text goes through TxtVoInt
                ' first.
                .Parameters.Add(New SqlClient.SqlParameter("@Br_Kopii", IIf(BrKopii.Trim = "", DBNull.Value, TxtVoInt(BrKopii))))
                .ExecuteNonQuery()
            End With
            OK_DodadenaPakLista = True
        Catch ex As Exception
            MyEx = ex
            MsgBox("Greska -- sp_ZacuvajPakLista " & ex.Message)
        End Try
        Return OK_DodadenaPakLista
    End Function

    ''' <summary>
    ''' A Nothing array counts as success and writes no rows. The loop stops at the first row whose
    ''' procedure throws and returns False, so the caller rolls back the header and any rows already
    ''' written.
    ''' </summary>
    Private Shared Function DodajStavki(ByVal cnTemp As SqlClient.SqlConnection, ByVal sqlTrans As SqlClient.SqlTransaction, ByVal MojCmd As SqlClient.SqlCommand, ByVal wPakLista As BazaPakListaCE.PakListaPolinja, ByVal SiteStavki() As BazaPakListaStavCE.PakStavPolinja) As Boolean
        Dim OK_DodadenaStavki As Boolean = False
        Dim Sledna As String
        Dim Kolic As Decimal
        Dim BarKodPak As String
        Dim Rbr As Integer = 0
        Dim I As Integer

        If SiteStavki Is Nothing Then
            Return True
        End If
        Dim MyEx As Exception
        Try
            Dim MaxI As Integer = UBound(SiteStavki)
            For I = 0 To MaxI

                With SiteStavki(I)
                    Sledna = .Sifra_Art.Trim
                    ' A blank article code is replaced with frmGlavna.DefArt, so every row is
                    ' written with an article code.
                    If Sledna = "" Then
                        Sledna = frmGlavna.DefArt
                    End If
                    Kolic = .Kolic
                    BarKodPak = .BarKodPak
                    Rbr = .Rbr
                End With

                With MojCmd
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "sp_ZacuvajPakListaStav"
                    .Connection = cnTemp
                    .Transaction = sqlTrans
                    .Parameters.Clear()
                    ParamKluc(MojCmd, wPakLista)
                    .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Art", Sledna))
                    .Parameters.Add(New SqlClient.SqlParameter("@Kolicina", Kolic))
                    .Parameters.Add(New SqlClient.SqlParameter("@Kutija", DBNull.Value))
                    .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Nar", DBNull.Value))
                    .Parameters.Add(New SqlClient.SqlParameter("@Broj_Nar", DBNull.Value))
                    ' A blank or all-space barcode is stored as NULL, not as an empty string.
                    If BarKodPak.Trim = "" Then
                        .Parameters.Add(New SqlClient.SqlParameter("@BarKodPak", DBNull.Value))
                    Else
                        .Parameters.Add(New SqlClient.SqlParameter("@BarKodPak", BarKodPak))
                    End If

                    .Parameters.Add(New SqlClient.SqlParameter("@Rbr", Rbr))
                    .ExecuteNonQuery()
                End With

            Next
            OK_DodadenaStavki = True

        Catch ex As Exception
            MyEx = ex
            MsgBox("Greska -- sp_ZacuvajPakListaStav " & ex.Message)
        End Try
        Return OK_DodadenaStavki
    End Function

    ''' <summary>
    ''' Adds the key shared by the number lookup, the header and the items. Mesto_Pak comes from the
    ''' current configuration, and Sifra_Pak is always 2. With wOutputBroj True, Broj_Pak is
    ''' declared as an Int output for the procedure to fill; otherwise the header's assigned number
    ''' is sent.
    ''' </summary>
    Private Shared Sub ParamKluc(ByVal MojCmd As SqlClient.SqlCommand, ByVal wPakLista As BazaPakListaCE.PakListaPolinja, Optional ByVal wOutputBroj As Boolean = False)
        With MojCmd
            .Parameters.Add(New SqlClient.SqlParameter("@Sifra_oe", wPakLista.Sifra_Oe))
            .Parameters.Add(New SqlClient.SqlParameter("@Mesto_Pak", BazaKonfigCE.TekOpcii.Mesto_Pak))
            .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Pak", 2))
            If wOutputBroj Then
                .Parameters.Add(New SqlClient.SqlParameter("@Broj_Pak", SqlDbType.Int))
                .Parameters("@Broj_Pak").Direction = ParameterDirection.Output
            Else
                .Parameters.Add(New SqlClient.SqlParameter("@Broj_Pak", wPakLista.Broj_Pak))
            End If
        End With
    End Sub

    Private Shared Function NajdiNarBrPak(ByVal cnTemp As SqlClient.SqlConnection, ByVal wPakLista As BazaPakListaCE.PakListaPolinja, ByRef wBrojDok As Integer, ByRef wPorakaGreska As String) As Boolean
        Dim cm As SqlClient.SqlCommand
        Dim OK_Najdena_Dok As Boolean = False
        cm = New SqlClient.SqlCommand
        Try
            With cm
                .CommandType = CommandType.StoredProcedure
                .CommandText = "sp_Sleden_Broj_PakLista"
                .Connection = cnTemp
                .Parameters.Clear()
                ParamKluc(cm, wPakLista, True)
                .Parameters.Add(New SqlClient.SqlParameter("@Greska", SqlDbType.Int))
                .Parameters("@Greska").Direction = ParameterDirection.ReturnValue
                .ExecuteNonQuery()
                Dim Kolku As Integer = CInt(.Parameters("@Greska").Value)
                If CInt(.Parameters("@Greska").Value) = 0 Then
                    wBrojDok = ObjVoInt(cm.Parameters("@Broj_Pak").Value)
                    OK_Najdena_Dok = True
                End If
            End With
        Catch ex As Exception
            MsgBox("Greska -- sp_Sleden_Broj_PakLista " & ex.Message)
        End Try
        Return OK_Najdena_Dok
    End Function

End Class
