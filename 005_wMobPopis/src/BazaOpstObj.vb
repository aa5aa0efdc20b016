Imports System.Data.SqlClient

''' <summary>
''' Base of the objects kept on the central server (BazaPopis, BazaLPopis). The subclass names the
''' stored procedure and adds its parameters; this class runs it on modPrv.cnSrv and keeps the
''' object's state: not defined, new (not on the server yet) or loaded from the server.
''' </summary>
Public MustInherit Class BazaOpstObj

    Protected eSostojba As SostDataObj = SostDataObj.Nedefiniran
    Private bCepnat As Boolean
    Private bForsNov As Boolean

#Region "Za nasledenite"
    Public MustOverride Function InternoIme() As String
    Protected MustOverride Sub KlucReset()
    Protected MustOverride Sub SmestiKluc(ByVal ID As Int32)
    Public MustOverride Sub DrugoReset()
    Protected MustOverride Sub ParamNov(ByVal MojCmd As SqlCommand)
    Protected MustOverride Sub ParamIzm(ByVal MojCmd As SqlCommand)
    Protected MustOverride Sub ParamBrisi(ByVal MojCmd As SqlCommand)
    Protected MustOverride Sub ParamPodigni(ByVal MojCmd As SqlCommand, ByVal SebePodigni As Boolean)
    Protected MustOverride Sub Smesti(ByVal sqlRead As SqlDataReader, ByVal DaliSifra As Boolean)
    Public MustOverride Function VoRed(ByRef NasaGreska As Greski, ByVal cnTek As SqlConnection) As Boolean
    Public MustOverride Function KompletenKluc(ByVal GledajBroj As Boolean) As Boolean

    ' Objects with lines load and write them in these; the others need nothing more.
    Protected Overridable Sub DodatnoRaise()
    End Sub
    Protected Overridable Sub PodigniDodatno(ByVal cnTek As SqlConnection)
    End Sub
    Protected Overridable Function DodatnoNov(ByVal MojCmd As SqlCommand) As Boolean
        Return True
    End Function
    Protected Overridable Function DodatnoIzm(ByVal MojCmd As SqlCommand) As Boolean
        Return True
    End Function
    Protected Overridable Function DodatnoBrisi(ByVal MojCmd As SqlCommand) As Boolean
        Return True
    End Function
#End Region

    ''' <summary>
    ''' Clears key and data and leaves the object not defined until the next load.
    ''' </summary>
    Public Sub Odnovo()
        KlucReset()
        DrugoReset()
        eSostojba = SostDataObj.Nedefiniran
        bCepnat = False
        bForsNov = False
    End Sub

    ''' <summary>
    ''' Set, the next Zacuvaj writes the object as new even when it was loaded from the server.
    ''' </summary>
    Public Property ForsNov() As Boolean
        Get
            Return bForsNov
        End Get
        Set(ByVal Value As Boolean)
            bForsNov = Value
        End Set
    End Property

    ''' <summary>
    ''' The setters call this when a value changes, so Zacuvaj knows there is something to write.
    ''' </summary>
    Protected Sub ObrabCepnat(ByVal Cepnat As Boolean)
        bCepnat = Cepnat
    End Sub

    ''' <summary>
    ''' Loads the row ParamPodigni asks for. SebePodigni False means a key given from outside, so the
    ''' key fields are taken from the row too. A row that is missing leaves the object new, unless
    ''' OpcPostoi asks for an existing one; Nepostoecki refuses a row that exists.
    ''' </summary>
    Public Function Podigni(ByVal SebePodigni As Boolean, ByVal OpcPostoi As PodigniOpcii, ByRef NasaGreska As Greski) As Boolean
        Dim MojCmd As New SqlCommand
        Dim sqlRead As SqlDataReader
        Dim Postoi As Boolean
        Try
            MojCmd.Connection = modPrv.cnSrv
            MojCmd.CommandType = CommandType.StoredProcedure
            ParamPodigni(MojCmd, SebePodigni)
            sqlRead = MojCmd.ExecuteReader(CommandBehavior.SingleRow)
            Postoi = sqlRead.Read
            If (Postoi AndAlso OpcPostoi = PodigniOpcii.Nepostoecki) OrElse _
               (Not Postoi AndAlso OpcPostoi = PodigniOpcii.Postoecki) Then
                sqlRead.Close()
                NasaGreska.Poraka = InternoIme() & IIf(Postoi, " postoi", " ne postoi")
                Return False
            End If
            If Postoi Then Smesti(sqlRead, Not SebePodigni)
            sqlRead.Close()
            If Postoi Then PodigniDodatno(modPrv.cnSrv)
        Catch ex As Exception
            NasaGreska.Poraka = ex.Message
            NasaGreska.ImaException = True
            Return False
        End Try

        If Postoi Then
            eSostojba = SostDataObj.DefiniranOdBaza
            DodatnoRaise()
        Else
            DrugoReset()
            eSostojba = SostDataObj.DefiniranNov
        End If
        bCepnat = False
        Return True
    End Function

    ''' <summary>
    ''' Checks the object with VoRed, then writes it as new (ParamNov, DodatnoNov) or as a change
    ''' (ParamIzm, DodatnoIzm). A loaded object nobody changed has nothing to write.
    ''' </summary>
    Public Function Zacuvaj(ByRef NasaGreska As Greski) As Boolean
        If Not VoRed(NasaGreska, modPrv.cnSrv) Then Return False
        If bForsNov OrElse eSostojba = SostDataObj.DefiniranNov Then Return Izvrsi("N", NasaGreska)
        If Not bCepnat Then Return True
        Return Izvrsi("I", NasaGreska)
    End Function

    ''' <summary>
    ''' Deletes a loaded object from the server (DodatnoBrisi, then ParamBrisi) and resets it.
    ''' </summary>
    Public Function Brisi(ByRef NasaGreska As Greski) As Boolean
        If eSostojba <> SostDataObj.DefiniranOdBaza Then
            NasaGreska.Poraka = InternoIme() & " ne postoi"
            Return False
        End If
        If Not Izvrsi("B", NasaGreska) Then Return False
        Odnovo()
        Return True
    End Function

    ''' <summary>
    ''' Runs the work (N new, I change, B delete) in one transaction on cnSrv. A procedure that
    ''' makes a new row may return its key, which SmestiKluc then stores.
    ''' </summary>
    Private Function Izvrsi(ByVal Rabota As String, ByRef NasaGreska As Greski) As Boolean
        Dim MojCmd As New SqlCommand
        Dim MojaTrans As SqlTransaction = Nothing
        Dim Vraten As New SqlParameter("@RETURN_VALUE", SqlDbType.Int)
        Try
            MojaTrans = modPrv.cnSrv.BeginTransaction
            MojCmd.Connection = modPrv.cnSrv
            MojCmd.Transaction = MojaTrans
            MojCmd.CommandType = CommandType.StoredProcedure
            If Rabota = "N" Then
                ParamNov(MojCmd)
                Vraten.Direction = ParameterDirection.ReturnValue
                MojCmd.Parameters.Add(Vraten)
                MojCmd.ExecuteNonQuery()
                If Konv.ObjVoInt(Vraten.Value) > 0 Then SmestiKluc(Konv.ObjVoInt(Vraten.Value))
                DodatnoNov(MojCmd)
            ElseIf Rabota = "I" Then
                ParamIzm(MojCmd)
                MojCmd.ExecuteNonQuery()
                DodatnoIzm(MojCmd)
            Else
                DodatnoBrisi(MojCmd)
                ParamBrisi(MojCmd)
                MojCmd.ExecuteNonQuery()
            End If
            MojaTrans.Commit()
        Catch ex As Exception
            Try
                If MojaTrans IsNot Nothing Then MojaTrans.Rollback()
            Catch
            End Try
            NasaGreska.Poraka = ex.Message
            NasaGreska.ImaException = True
            Return False
        End Try

        If Rabota <> "B" Then eSostojba = SostDataObj.DefiniranOdBaza
        bCepnat = False
        bForsNov = False
        Return True
    End Function

End Class
