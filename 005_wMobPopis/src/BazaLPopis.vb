''' <summary>
''' Holds one LPopis list, keyed by IDPopis and a list number, with its array of LPopis item rows,
''' and supplies the SQL commands and parameters that the BazaOpstObj hooks use to load, insert,
''' update and delete it. Setting Sifra_OE or Datum resolves IDPopis through a BazaPopis lookup.
''' Once the key is complete, those setters and BrojLista reload the record through SebePodigni, so
''' the order in which key properties are assigned decides when loads happen. VoRed checks a record
''' before it is saved, and saving rows deletes every row for the key and then reinserts each row
''' that has an article code. The shared functions SledenBroj and NajdiPoslLista compute list
''' numbers straight from the LPopis table.
''' </summary>
Public Class BazaLPopis
    Inherits BazaOpstObj
    ''' <summary>
    ''' Raised with bImeArt from DodatnoRaise and with an empty string from DrugoReset.
    ''' </summary>
    Public Event DodeliOdObj(ByVal ImeArt As String)
    Public Event SmenetBroj()
    Private bIDPopis As Int32
    Private bSifOE As String
    Private bDatum As Date
    Private bBrojLista As Int32
    Private bIDLista As Int32
    Private bSifArt As String
    Private bImeArt As String
    Private bKolPopis As Decimal
    ''' <summary>
    ''' Item rows of the list. DrugoReset leaves a zero-length array, and the StavkiLPopis setter
    ''' can set it to Nothing.
    ''' </summary>
    Private bStavkiLPopis() As LPopis
    Private bZatv As String
    Private bRokKontrOE As String
    ''' <summary>
    ''' Key passed to the Podigni overload. ParamKluc_OdParam is the only code that reads these
    ''' fields.
    ''' </summary>
    Private pIDPopis As Int32
    Private pBrojLista As Int32
    ''' <summary>
    ''' Lookup object that turns Datum plus Sifra_OE into IDPopis and supplies the Zatvoren flag.
    ''' </summary>
    Private MojPopis As New BazaPopis
    Public Overrides Function InternoIme() As String
        Return "LPopis"
    End Function

    ''' <summary>
    ''' The date goes back to today, so a later Sifra_OE lookup resolves IDPopis against today's
    ''' date.
    ''' </summary>
    Protected Overrides Sub KlucReset()
        bIDPopis = Nothing
        bSifOE = ""
        bDatum = Date.Today
        bBrojLista = Nothing
        bIDLista = Nothing
    End Sub

    Protected Overrides Sub SmestiKluc(ByVal ID As Integer)
        bIDPopis = ID
    End Sub

    Public Overrides Sub DrugoReset()
        bKolPopis = Nothing
        bImeArt = ""
        bZatv = ""
        bRokKontrOE = "N"
        ' ReDim to -1 gives an empty array, so UBound loops such as the one in DodatnoNov run zero
        ' times.
        ReDim bStavkiLPopis(-1)
        RaiseEvent DodeliOdObj("")
    End Sub
    Protected Overrides Sub DodatnoRaise()
        RaiseEvent DodeliOdObj(bImeArt)
    End Sub

    ''' <summary>
    ''' Makes the same ObrabCepnat(True) call as the StavkiLPopis setter. The getter returns the
    ''' internal array itself, so callers that edit rows in place can use this to flag the change.
    ''' </summary>
    Public Sub ForsCepnat()
        ObrabCepnat(True)
    End Sub

    Protected Overrides Sub ParamNov(ByVal MojCmd As SqlClient.SqlCommand)
        With MojCmd
            .CommandText = "sp_IzmeniPopis1"
            ParamOpst(MojCmd)
        End With
    End Sub

    Protected Overrides Sub ParamIzm(ByVal MojCmd As SqlClient.SqlCommand)
        With MojCmd
            .CommandText = "sp_IzmeniPopis1"
            ParamOpst(MojCmd)
        End With
    End Sub

    Protected Sub ParamOpst(ByVal MojCmd As SqlClient.SqlCommand)
        With MojCmd
            ' Clearing first stops a reused command from carrying parameters left from an earlier
            ' call.
            .Parameters.Clear()
            .Parameters.Add(New SqlClient.SqlParameter("@IDPopis", bIDPopis))
        End With
    End Sub

    Protected Overrides Sub ParamBrisi(ByVal MojCmd As SqlClient.SqlCommand)
        With MojCmd
            .CommandText = "sp_BrisiLPopis"
            .Parameters.Clear()
            .Parameters.Add(New SqlClient.SqlParameter("@IDPopis", bIDPopis))
            .Parameters.Add(New SqlClient.SqlParameter("@Broj", bBrojLista))
        End With
    End Sub


    ''' <summary>
    ''' Returns True when the record may be saved. On failure it returns False and, in most cases, a
    ''' message in NasaGreska.
    ''' </summary>
    Public Overrides Function VoRed(ByRef NasaGreska As Greski, ByVal cnTek As SqlClient.SqlConnection) As Boolean
        Const prvdel As String = "nevneseno"
        Const vtordel As String = "pole"
        Dim Lpop As New SqlClient.SqlCommand
        Dim LpopRead As SqlClient.SqlDataReader
        Dim NovBroj As Int32
        Dim ProvGreska As String = ""

        If eSostojba = SostDataObj.Nedefiniran Then
            NasaGreska.Poraka = "Nedefiniran"
            VoRed = False
        Else
            If eSostojba = SostDataObj.DefiniranNov Then
                With Lpop
                    .Connection = cnTek
                    .CommandType = CommandType.Text
                    ' Only for a new record: looks for an existing row with the same IDPopis and
                    ' list number.
                    .CommandText = "SELECT * FROM LPopis WHERE IDPopis = @IDPopis AND Broj = @Broj"
                    .Parameters.Add(New SqlClient.SqlParameter("@IDPopis", bIDPopis))
                    .Parameters.Add(New SqlClient.SqlParameter("@Broj", bBrojLista))
                    LpopRead = .ExecuteReader(CommandBehavior.SingleRow)
                End With

                If LpopRead.Read Then
                    LpopRead.Close()
                    ' A clash exists, so MAX is not NULL. For example, if lists 1 to 7 exist,
                    ' NovBroj becomes 8 and the user is asked to accept it, with Da as the
                    ' default; refusing aborts the save.
                    Lpop.CommandText = "SELECT MAX(BROJ) FROM LPopis WHERE IDPopis = @IDPopis"
                    LpopRead = Lpop.ExecuteReader
                    If Not LpopRead.Read Then
                        LpopRead.Close()
                        Return False
                    Else
                        NovBroj = Convert.ToInt32(LpopRead(0)) + 1
                        LpopRead.Close()
                        If Msg.Pras("mozenovbroj", Convert.ToString(NovBroj), DaNe.Da) Then
                            bBrojLista = NovBroj
                        Else
                            Return False
                        End If
                    End If
                End If
                LpopRead.Close()
            Else
                ' For records that are not new, 0 means a key part is unset. IDPopis is tested
                ' first, so only one field label is reported.
                If bIDPopis = Nothing Then
                    ProvGreska = "Org.ed. "
                ElseIf bBrojLista = Nothing Then
                    ProvGreska = "Br.pop.l. "
                End If
            End If

            If ProvGreska <> "" Then
                ' The message is the two constants followed by the label of the missing field.
                NasaGreska.Poraka = prvdel & vtordel & ProvGreska
                Return False
            End If

            ' IDPopis is resolved again from date and OE, overwriting bIDPopis, and the save is
            ' refused when the list's popis is marked closed ("D").
            With MojPopis
                .Odnovo()
                .Datum = bDatum
                .Sifra_OE = bSifOE
                bIDPopis = .IDPopis
                If .Zatvoren = "D" Then
                    NasaGreska.Poraka = "Popisot e zatvoren"
                    Return False
                End If
            End With

            Return True
        End If
    End Function
    ''' <summary>
    ''' Reads only the key columns, and only when DaliSifra is True. On an exception it shows the
    ''' message and keeps the earlier values.
    ''' </summary>
    Protected Overrides Sub Smesti(ByVal sqlRead As SqlClient.SqlDataReader, ByVal DaliSifra As Boolean)
        Dim Brojac As Integer = -1

        Try
            If DaliSifra Then
                bIDPopis = Convert.ToInt32(sqlRead("IDPopis"))
                bBrojLista = Convert.ToInt32(sqlRead("Broj"))
            End If
        Catch ex As Exception
            MsgBox(ex.Message + ex.GetBaseException.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Loads all item rows for the key into bStavkiLPopis, growing the array in steps of 100 and
    ''' trimming it at the end.
    ''' </summary>
    Protected Overrides Sub PodigniDodatno(ByVal cnTek As SqlClient.SqlConnection)
        Dim LPopisIzvestCmd As New SqlClient.SqlCommand
        Dim LPopisRead As SqlClient.SqlDataReader
        Dim BrojZapisi As Int32 = -1
        Dim MaxZapisi As Int32 = 100

        ReDim bStavkiLPopis(MaxZapisi)

        With LPopisIzvestCmd
            .Connection = cnTek
            .CommandType = CommandType.StoredProcedure
            .CommandText = "sp_PodigniLPopis"
            .Parameters.Clear()
            .Parameters.Add(New SqlClient.SqlParameter("@IDPopis", bIDPopis))
            .Parameters.Add(New SqlClient.SqlParameter("@Broj", bBrojLista))
        End With

        LPopisRead = LPopisIzvestCmd.ExecuteReader

        While LPopisRead.Read
            BrojZapisi += 1
            ' Trace with 250 rows: the array starts with bound 100 and grows to 200 at row index
            ' 101 and to 300 at index 201. It is then trimmed to bound 249. With no rows the bound
            ' ends at -1, giving an empty array.
            If BrojZapisi > MaxZapisi Then
                MaxZapisi += 100
                ReDim Preserve bStavkiLPopis(MaxZapisi)
            End If

            With bStavkiLPopis(BrojZapisi)
                .Sifra_Art = Convert.ToString(LPopisRead("Sifra_art"))
                .ImeArt = Convert.ToString(LPopisRead("Imeart"))
                .Kolicina = Convert.ToDecimal(LPopisRead("Popis"))
                .Cena = ObjVoDec(LPopisRead("Cena"))
                .EdMera = ObjVoStr(LPopisRead("EdMera"))
                .KontrSer = ObjVoStr(LPopisRead("KontrSer"))
                .RokKontrDali = ObjVoStr(LPopisRead("RokKontrDali"))
            End With

        End While

        ReDim Preserve bStavkiLPopis(BrojZapisi)
        LPopisRead.Close()

    End Sub

    ''' <summary>
    ''' Uses the same procedure and key as PodigniDodatno.
    ''' </summary>
    Protected Overrides Sub ParamPodigni(ByVal MojCmd As System.Data.SqlClient.SqlCommand, ByVal SebePodigni As Boolean)
        With MojCmd
            .CommandText = "sp_PodigniLPopis"
            .Parameters.Clear()
            .Parameters.Add(New SqlClient.SqlParameter("@IDPopis", bIDPopis))
            .Parameters.Add(New SqlClient.SqlParameter("@Broj", bBrojLista))
        End With
    End Sub

    ''' <summary>
    ''' Inserts each row whose Sifra_Art is non-empty, reusing one command and rebuilding its
    ''' parameters for every row.
    ''' </summary>
    Protected Overrides Function DodatnoNov(ByVal MojCmd As SqlClient.SqlCommand) As Boolean
        Dim wKontrSer As String
        With MojCmd
            For I As Int32 = 0 To UBound(bStavkiLPopis)
                If bStavkiLPopis(I).Sifra_Art <> "" Then
                    .CommandText = "SP_ZacuvajLPopis"
                    .Parameters.Clear()
                    .Parameters.Add(New SqlClient.SqlParameter("@IDPopis", bIDPopis))
                    .Parameters.Add(New SqlClient.SqlParameter("@Broj", bBrojLista))
                    .Parameters.Add(New SqlClient.SqlParameter("@Sifra_art", bStavkiLPopis(I).Sifra_Art))
                    .Parameters.Add(New SqlClient.SqlParameter("@Popis", bStavkiLPopis(I).Kolicina))

                    wKontrSer = ObjVoStr(bStavkiLPopis(I).KontrSer).Trim
                    ' A blank or whitespace KontrSer is sent as DBNull instead of an empty string.
                    .Parameters.Add(New SqlClient.SqlParameter("@KontrSer", IIf(wKontrSer = "", DBNull.Value, wKontrSer)))

                    .Parameters.Add(New SqlClient.SqlParameter("@TipUred", "W"))
                    .Parameters.Add(New SqlClient.SqlParameter("@Rbr", bStavkiLPopis(I).Rbr))
                    .Parameters.Add(New SqlClient.SqlParameter("@NovNacin", "D"))
                    ' @Broj is InputOutput so the procedure can hand back a list number.
                    .Parameters("@Broj").Direction = ParameterDirection.InputOutput
                    .ExecuteNonQuery()
                    ' The number returned for the row with Rbr 1 becomes bBrojLista and is sent as
                    ' @Broj for every later row.
                    If bStavkiLPopis(I).Rbr = 1 Then
                        bBrojLista = Convert.ToInt32(.Parameters("@Broj").Value)
                    End If
                End If
            Next I
        End With
        Return True
    End Function
    ''' <summary>
    ''' Replaces the rows by deleting all rows for the key and then inserting the current array.
    ''' Both results are ignored, and the function returns True.
    ''' </summary>
    Protected Overrides Function DodatnoIzm(ByVal MojCmd As SqlClient.SqlCommand) As Boolean
        DodatnoBrisi(MojCmd)
        DodatnoNov(MojCmd)
        Return True
    End Function
    ''' <summary>
    ''' Removes every row of this IDPopis and list number.
    ''' </summary>
    Protected Overrides Function DodatnoBrisi(ByVal MojCmd As SqlClient.SqlCommand) As Boolean
        With MojCmd
            .CommandText = "sp_BrisiLPopis"
            .Parameters.Clear()
            .Parameters.Add(New SqlClient.SqlParameter("@IDPopis", bIDPopis))
            .Parameters.Add(New SqlClient.SqlParameter("@Broj", bBrojLista))
            .ExecuteNonQuery()
        End With
        Return True
    End Function
    ''' <summary>
    ''' Adds the key without clearing, so the caller must clear the parameters first.
    ''' </summary>
    Private Sub ParamKluc(ByVal MojCmd As SqlClient.SqlCommand)
        With MojCmd
            .Parameters.Add(New SqlClient.SqlParameter("@IDPopis", bIDPopis))
            .Parameters.Add(New SqlClient.SqlParameter("@Broj", bBrojLista))
        End With
    End Sub

    ''' <summary>
    ''' Same as ParamKluc, but uses the key stored by the Podigni overload.
    ''' </summary>
    Private Sub ParamKluc_OdParam(ByVal MojCmd As SqlClient.SqlCommand)
        With MojCmd
            .Parameters.Add(New SqlClient.SqlParameter("@IDPopis", pIDPopis))
            .Parameters.Add(New SqlClient.SqlParameter("@Broj", pBrojLista))
        End With
    End Sub

    ''' <summary>
    ''' 0 counts as unset. With GledajBroj False, only IDPopis is required.
    ''' </summary>
    Public Overrides Function KompletenKluc(ByVal GledajBroj As Boolean) As Boolean
        If bIDPopis = 0 Then
            Return False
        Else
            If GledajBroj AndAlso bBrojLista = 0 Then
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Stores the requested key in pIDPopis and pBrojLista, then calls the base Podigni with False.
    ''' </summary>
    Public Overloads Function Podigni(ByVal wIDPopis As Int32, ByVal wBrLista As Int32, ByVal OpcPostoi As PodigniOpcii, ByRef NasaGreska As Greski) As Boolean
        pIDPopis = wIDPopis
        pBrojLista = wBrLista
        Return Podigni(False, OpcPostoi, NasaGreska)


    End Function
    ''' <summary>
    ''' Reloads using the object's own key fields, passing True and PodigniOpcii.PostoiNepostoi. The
    ''' error details go unused.
    ''' </summary>
    Private Function SebePodigni() As Boolean
        Dim NasaGreska As Greski

        Return Podigni(True, PodigniOpcii.PostoiNepostoi, NasaGreska)
    End Function

    ''' <summary>
    ''' Next list number in the band 1000 to 4999 for a count. With no rows in the band it returns
    ''' 1001, and with a maximum of 1042 it returns 1043. IDPopis below 1 returns 0.
    ''' </summary>
    Public Shared Function SledenBroj(ByVal IDPopis As Integer, ByVal cnTek As SqlClient.SqlConnection) As Integer
        Dim MaxCmd As SqlClient.SqlCommand
        Dim MaxRead As SqlClient.SqlDataReader
        Dim MinBroj, NovBroj As Int32

        If IDPopis < 1 Then
            Return 0
        End If

        MinBroj = 1000
        MaxCmd = New SqlClient.SqlCommand

        With MaxCmd
            .Connection = cnTek
            .CommandType = CommandType.Text
            .CommandText = "SELECT MAX(BROJ) FROM LPopis WHERE IDPopis = @IDPopis AND Broj>=1000 AND Broj<5000"
            .Parameters.Add(New SqlClient.SqlParameter("@IDPopis", IDPopis))
        End With

        MaxRead = MaxCmd.ExecuteReader
        ' MAX over no rows is NULL, so MinBroj keeps its 1000.
        If MaxRead.Read AndAlso Not MaxRead(0) Is System.DBNull.Value Then
            MinBroj = Convert.ToInt32(MaxRead(0))
        End If
        MaxRead.Close()

        NovBroj = MinBroj + 1
        Return NovBroj

    End Function

    Public Property IDPopis() As Integer
        Get
            Return bIDPopis
        End Get
        Set(ByVal Value As Integer)
            bIDPopis = Value
        End Set
    End Property

    Public ReadOnly Property ZatvPopis() As String
        Get
            Return MojPopis.Zatvoren
        End Get
    End Property

    ''' <summary>
    ''' The setter trims the value, clears IDPopis and resolves it again through MojPopis. When the
    ''' key is then complete, it reloads the record.
    ''' </summary>
    Public Property Sifra_OE() As String
        Get
            Return bSifOE
        End Get
        Set(ByVal Value As String)
            bSifOE = Value.Trim
            bIDPopis = Nothing
            With MojPopis
                .Odnovo()
                .Datum = bDatum
                .Sifra_OE = bSifOE
                bIDPopis = .IDPopis
            End With

            If KompletenKluc(True) Then
                SebePodigni()
            End If
        End Set
    End Property

    Public ReadOnly Property RokKontrOE() As String
        Get
            Return bRokKontrOE
        End Get
    End Property


    Public Property Datum() As Date
        Get
            Return bDatum
        End Get
        Set(ByVal Value As Date)
            ' Unlike Sifra_OE, this setter does not clear bIDPopis before the lookup.
            bDatum = Value

            With MojPopis
                .Odnovo()
                .Datum = bDatum
                .Sifra_OE = bSifOE
                bIDPopis = .IDPopis
            End With

            If KompletenKluc(True) Then
                SebePodigni()
            End If

        End Set
    End Property

    Public Property BrojLista() As Integer
        Get
            Return bBrojLista
        End Get
        Set(ByVal Value As Integer)
            bBrojLista = Value
            ' Reloads only when IDPopis is positive and the list number is non-zero.
            If bIDPopis > 0 AndAlso KompletenKluc(True) Then
                SebePodigni()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter works on a copy of the incoming array and calls ObrabCepnat only when something
    ''' differs, so passing an equal array flags nothing.
    ''' </summary>
    Public Property StavkiLPopis() As LPopis()
        Get
            Return bStavkiLPopis
        End Get
        Set(ByVal Value As LPopis())
            If Value Is Nothing Then
                ' Nothing clears the rows and flags a change only if rows existed.
                If bStavkiLPopis IsNot Nothing AndAlso bStavkiLPopis.Length > 0 Then ObrabCepnat(True)
                bStavkiLPopis = Nothing
            Else
                Dim nu As Integer
                Dim rb() As LPopis
                nu = UBound(Value)
                ReDim rb(nu)
                Array.Copy(Value, 0, rb, 0, nu + 1)
                ' A length change discards the old rows, so every element then counts as different
                ' and is copied.
                If bStavkiLPopis Is Nothing OrElse rb.Length <> bStavkiLPopis.Length Then
                    If bStavkiLPopis IsNot Nothing AndAlso bStavkiLPopis.Length > 0 Then ObrabCepnat(True)
                    ReDim bStavkiLPopis(nu)
                End If
                For Inx As Integer = 0 To nu
                    If Not rb(Inx).Equals(bStavkiLPopis(Inx)) Then
                        bStavkiLPopis(Inx) = rb(Inx)
                        ObrabCepnat(True)
                    End If
                Next Inx
            End If
        End Set
    End Property


    ''' <summary>
    ''' Uses the shared connection modPrv.cnSrv and returns MAX(Broj)+1; for example, a maximum of 7
    ''' gives 8. When no rows exist, MAX is NULL, Convert.ToInt32 throws, and the catch leaves 0.
    ''' </summary>
    Public Shared Function NajdiPoslLista(ByVal wIdPopis As Int32) As Int32
        Dim ListaCmd As New SqlClient.SqlCommand, ListaRead As SqlClient.SqlDataReader = Nothing
        Dim PoslBroj As Int32 = 0

        Try
            With ListaCmd
                .Connection = modPrv.cnSrv
                .CommandType = CommandType.Text
                .CommandText = "SELECT MAX(BROJ) FROM LPopis WHERE IDPopis = @IDPopis"
                .Parameters.Add(New SqlClient.SqlParameter("@IDPopis", wIdPopis))
            End With
            ListaRead = ListaCmd.ExecuteReader
            If ListaRead.Read() Then
                PoslBroj = Convert.ToInt32(ListaRead(0)) + 1

            End If
            ListaRead.Close()

        Catch ex As Exception
            ' Closes the reader on failure so the shared connection is not left with an open
            ' reader.
            Try
                If ListaRead IsNot Nothing Then ListaRead.Close()
            Catch ex1 As Exception
            End Try
        End Try

        Return PoslBroj

    End Function

End Class
