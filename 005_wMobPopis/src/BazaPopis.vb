' Keeps one Popis record, keyed by organisational unit code and date, in private fields, and maps
' it to the SqlClient stored procedures that insert, update, delete and load it. The Overrides
' region holds the hooks inherited from BazaOpstObj: the Param* methods fill a SqlCommand, Smesti
' copies a read row into the fields, the reset methods restore defaults, and VoRed validates
' before a save. Setting Sifra_OE or Datum reloads the record once the key is complete. The other
' setters report a real change through ObrabCepnat(True). A shared helper finds the latest record
' for a unit.
Imports System.Data.SqlClient
Imports System.Convert

Public Class BazaPopis
    Inherits BazaOpstObj

#Region "Staveno"
    'Popis podatoci
    Private bIDPopis As Int32
    Private bSifOE As String
    Private bDatum As Date
    Private bOpis As String
    ''' <summary>
    ''' Holds a D/N flag, defaulting to "D" after DrugoReset.
    ''' </summary>
    Private bCelosen As String
    Private bSifDokK As String
    Private bSifDokV As String
    ''' <summary>
    ''' Broj_dok_v reads and writes this field, and Broj_dok_k uses bBrDokKus.
    ''' </summary>
    Private bBrDokVis As Integer
    Private bBrDokKus As Integer
    ''' <summary>
    ''' A value of "D" makes VoRed refuse the record as closed.
    ''' </summary>
    Private bZatv As String
    Private bIzmenet As String
    Private bImeTipDok As String
    Private bSifra_Kup As String

    ''' <summary>
    ''' Carries the document type name read by Smesti. It is raised with an empty name after
    ''' DrugoReset.
    ''' </summary>
    Public Event DodeliOdObj(ByVal ImeTipDokm As String)
    Public Event SmenetBroj()
#End Region


#Region "Overrides"
    Public Overrides Function InternoIme() As String
        Return "Popis"
    End Function

    ''' <summary>
    ''' Clears only the key fields. The date restarts at today rather than an empty date.
    ''' </summary>
    Protected Overrides Sub KlucReset()
        bIDPopis = 0
        bSifOE = ""
        bDatum = Date.Today
    End Sub

    Protected Overrides Sub SmestiKluc(ByVal ID As Int32)
        bIDPopis = ID
    End Sub

    ''' <summary>
    ''' Resets every non-key field to its default. The raised event passes the now empty type name,
    ''' so handlers see the cleared state.
    ''' </summary>
    Public Overrides Sub DrugoReset()
        bOpis = ""
        bCelosen = "D"
        bSifDokK = "991"
        bSifDokV = "992"
        bBrDokVis = 0
        bBrDokKus = 0
        bZatv = "N"
        bIzmenet = "N"
        bImeTipDok = ""
        bSifra_Kup = ""
        RaiseEvent DodeliOdObj(bImeTipDok)
    End Sub

    Protected Overrides Sub DodatnoRaise()
        RaiseEvent DodeliOdObj(bImeTipDok)
    End Sub

    Protected Overrides Sub ParamNov(ByVal MojCmd As SqlClient.SqlCommand)
        With MojCmd
            .CommandText = "SP_ZacuvajPopis"
            ParamOpst(MojCmd)
        End With
    End Sub

    Protected Overrides Sub ParamIzm(ByVal MojCmd As SqlClient.SqlCommand)
        With MojCmd
            .CommandText = "SP_IzmeniPopis"
            ParamOpst(MojCmd)
        End With
    End Sub

    ''' <summary>
    ''' Shared by insert and update, which differ only in the procedure name. Clearing first stops a
    ''' reused command from carrying old parameters. IDPopis is not sent.
    ''' </summary>
    Protected Sub ParamOpst(ByVal MojCmd As SqlClient.SqlCommand)
        With MojCmd
            .Parameters.Clear()
            .Parameters.Add(New SqlParameter("@Sifra_OE", bSifOE))
            .Parameters.Add(New SqlParameter("@Datum", bDatum))
            .Parameters.Add(New SqlParameter("@Opis", bOpis))
            .Parameters.Add(New SqlParameter("@Celosen", bCelosen))
            .Parameters.Add(New SqlParameter("@Zatvoren", bZatv))
            .Parameters.Add(New SqlParameter("@Izmenet", bIzmenet))
            ' An empty code is sent as DBNull. IIf evaluates both branches, so Konv.TxtVoInt16
            ' also runs when the code is empty.
            .Parameters.Add(New SqlParameter("@Sifra_dokK", IIf(bSifDokK = "", DBNull.Value, Konv.TxtVoInt16(bSifDokK))))
            .Parameters.Add(New SqlParameter("@Sifra_dokV", IIf(bSifDokV = "", DBNull.Value, Konv.TxtVoInt16(bSifDokV))))
            .Parameters.Add(New SqlParameter("@Broj_dok_k", bBrDokKus))
            .Parameters.Add(New SqlParameter("@Broj_dok_v", bBrDokVis))
            ' An empty Sifra_Kup is stored as NULL, not as an empty string.
            .Parameters.Add(New SqlParameter("@Sifra_Kup", IIf(bSifra_Kup = "", DBNull.Value, bSifra_Kup)))
        End With
    End Sub

    ''' <summary>
    ''' Deletes by unit and date. Convert.ToInt16 throws if bSifOE is empty or not numeric.
    ''' </summary>
    Protected Overrides Sub ParamBrisi(ByVal MojCmd As SqlClient.SqlCommand)
        With MojCmd
            .CommandText = "sp_BrisiPopis"
            .Parameters.Clear()
            .Parameters.Add(New SqlParameter("@Sifra_OE", Convert.ToInt16(bSifOE)))
            .Parameters.Add(New SqlParameter("@Datum", bDatum))
        End With
    End Sub

    ''' <summary>
    ''' The checks run in order: undefined state, missing unit code, then the closed flag. Only the
    ''' first failure is reported in NasaGreska.Poraka. For example, an empty unit code on a closed
    ''' record reports the missing field, not the closure.
    ''' </summary>
    Public Overrides Function VoRed(ByRef NasaGreska As Greski, ByVal cnTek As SqlConnection) As Boolean
        Dim ZborPoraka As String = "ne e vneseno"
        Dim Pole As String = "pole"
        Dim Vistina As Boolean
        Dim NedostasuvaPole As String = ""
        If eSostojba = SostDataObj.Nedefiniran Then
            NasaGreska.Poraka = "Nedefiniran"
            Return False
        End If
        If bSifOE = "" Then NedostasuvaPole = "Org.ed. "
        If NedostasuvaPole <> "" Then
            NasaGreska.Poraka = ZborPoraka & Pole & NedostasuvaPole
            Vistina = False
        Else
            If bZatv = "D" Then
                NasaGreska.Poraka = "Popisot e zatvoren"
                Vistina = False
            Else
                Vistina = True
            End If
        End If
        Return Vistina
    End Function

    ''' <summary>
    ''' When DaliSifra is False, the key fields already set are kept and only the rest is copied.
    ''' </summary>
    Protected Overrides Sub Smesti(ByVal sqlRead As SqlClient.SqlDataReader, ByVal DaliSifra As Boolean)

        ' Any failure is shown in a message box and swallowed. Fields assigned before the failing
        ' column keep their new values, and the rest keep their old ones.
        Try
            If DaliSifra = True Then
                bSifOE = Convert.ToString(sqlRead.Item("Sifra_OE"))
                bDatum = Convert.ToDateTime(sqlRead.Item("Datum"))
            End If
            bIDPopis = Convert.ToInt32(sqlRead.Item("IDPopis"))
            bOpis = Convert.ToString(sqlRead.Item("Opis"))
            bCelosen = Convert.ToString(sqlRead.Item("Celosen"))
            bZatv = Convert.ToString(sqlRead.Item("Zatvoren"))
            bIzmenet = Convert.ToString(sqlRead.Item("Izmenet"))
            bSifDokK = Convert.ToString(sqlRead.Item("Sifra_dokK"))
            bSifDokV = Convert.ToString(sqlRead.Item("Sifra_dokV"))
            ' Convert.ToInt32 throws on DBNull, so these two columns must not be NULL.
            bBrDokKus = Convert.ToInt32(sqlRead.Item("Broj_dok_k"))
            bBrDokVis = Convert.ToInt32(sqlRead.Item("Broj_dok_v"))
            bImeTipDok = Convert.ToString(sqlRead.Item("ImeDok"))
            ' Uses Konv.ObjVoStr, unlike the Convert.ToString calls above it.
            bSifra_Kup = Konv.ObjVoStr(sqlRead.Item("Sifra_Kup"))
        Catch ex As Exception
            MsgBox(ex.Message & ex.GetBaseException.ToString, 0, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' When SebePodigni is True, the key comes from the current fields. Otherwise it comes from
    ''' pSifOE/pDatum, which the public Podigni overload stored.
    ''' </summary>
    Protected Overrides Sub ParamPodigni(ByVal MojCmd As System.Data.SqlClient.SqlCommand, ByVal SebePodigni As Boolean)
        With MojCmd
            .CommandText = "sp_PodigniPopis"
            .Parameters.Clear()
            If SebePodigni Then
                ParamKluc(MojCmd)
            Else
                ParamKluc_OdParam(MojCmd)
            End If
        End With
    End Sub
    
    Private Sub ParamKluc(ByVal MojCmd As System.Data.SqlClient.SqlCommand)
        With MojCmd
            .Parameters.Add(New SqlParameter("@Sifra_OE", Convert.ToInt16(bSifOE)))
            .Parameters.Add(New SqlParameter("@Datum", bDatum))
        End With
    End Sub

    Private Sub ParamKluc_OdParam(ByVal MojCmd As System.Data.SqlClient.SqlCommand)
        With MojCmd
            ' Reads the key stashed by Podigni(Sifra_OE, Datum, ...), so the object's own key
            ' fields are not changed before the load.
            .Parameters.Add(New SqlParameter("@Sifra_oe", Convert.ToInt16(pSifOE)))
            .Parameters.Add(New SqlParameter("@Datum", pDatum))
        End With
    End Sub
#End Region

#Region "Pomosni"
    ''' <summary>
    ''' Only the unit code is checked, because bDatum always holds some date. GledajBroj is not
    ''' used.
    ''' </summary>
    Public Overrides Function KompletenKluc(ByVal GledajBroj As Boolean) As Boolean
        If bSifOE = "" Then
            Return False
        End If
        Return True
    End Function

    Private pSifOE As String
    Private pDatum As Date
    ''' <summary>
    ''' Stores the requested key, then runs the inherited load with False so that ParamPodigni takes
    ''' the stashed values.
    ''' </summary>
    Public Overloads Function Podigni(ByVal Sifra_OE As String, ByVal Datum As Date, ByVal OpcPostoi As PodigniOpcii, ByRef NasaGreska As Greski) As Boolean
        pSifOE = Sifra_OE
        pDatum = Datum
        Return Podigni(False, OpcPostoi, NasaGreska)
    End Function

    ''' <summary>
    ''' Reloads with the object's own key, using PostoiNepostoi. Any error detail in the local
    ''' Greski is discarded; only the success flag is returned.
    ''' </summary>
    Private Function SebePodigni() As Boolean
        Dim NasaGreska As New Greski
        Dim Vistina As Boolean
        Vistina = MyBase.Podigni(True, PodigniOpcii.PostoiNepostoi, NasaGreska)
        Return Vistina
    End Function
#End Region

#Region "Shared dodadeni"
    ''' <summary>
    ''' Finds the row with the highest IDPopis below 9999999 for the unit. The descending order
    ''' together with SingleRow means only that row is read.
    ''' </summary>
    Public Shared Function NajdiPoslPopis(ByVal cnTek As SqlConnection, ByVal wSifOe As String) As ZaglPopis
        Dim tempZagl As ZaglPopis
        Dim cmTemp As New SqlCommand
        Dim drTmp As SqlDataReader
        With cmTemp
            .Connection = cnTek
            ' The unit code is passed as a parameter, not concatenated into the SQL text.
            .CommandText = "SELECT Sifra_Oe, Datum, IdPopis FROM Popis WHERE IDPopis<9999999 and Sifra_Oe=@Sifra_Oe ORDER BY IDPopis Desc"
            .Parameters.Add(New SqlParameter("@Sifra_Oe", wSifOe))
            .CommandType = CommandType.Text
            drTmp = .ExecuteReader(CommandBehavior.SingleRow)
        End With
        If drTmp.Read Then
            With tempZagl
                .Sifra_OE = Convert.ToInt32(drTmp.Item("Sifra_OE"))
                .Datum = Convert.ToDateTime(drTmp.Item("Datum"))
                .IdPopis = Konv.ObjVoInt(drTmp.Item("IdPopis"))
            End With
        Else
            ' If no row is found, the result falls back to unit 1 and today's date, and IdPopis is
            ' left unset.
            With tempZagl
                .Sifra_OE = 1
                .Datum = Date.Today
            End With
        End If
        ' The reader is closed before returning, so the connection can run another command.
        drTmp.Close()
        Return tempZagl
    End Function
#End Region


#Region "Properties"
    Public ReadOnly Property IDPopis() As Integer
        Get
            Return bIDPopis
        End Get
    End Property

    Public Property Sifra_OE() As String
        Get
            Return bSifOE
        End Get
        Set(ByVal Value As String)
            ' Trims the value and then reloads at once. For example, "  12 " is stored as "12" and
            ' loaded with the current bDatum. Setting Sifra_OE and then Datum therefore causes two
            ' loads.
            bSifOE = Value.Trim
            If KompletenKluc(True) Then SebePodigni()
        End Set
    End Property

    Public Property Datum() As DateTime
        Get
            Return bDatum
        End Get
        Set(ByVal Value As DateTime)
            bDatum = Value
            ' A date change on a complete key reloads the record. This setter neither compares
            ' with the old value nor calls ObrabCepnat.
            If KompletenKluc(True) Then SebePodigni()
        End Set
    End Property

    Public Property Opis() As String
        Get
            Return bOpis
        End Get
        Set(ByVal Value As String)
            ' The trimmed value is compared with the stored one, so assigning the same text does
            ' not report a change.
            Dim Promena As String = Trim(Value)
            If Promena <> bOpis Then
                bOpis = Promena
                ObrabCepnat(True)
            End If
        End Set
    End Property

    Public Property Celosen() As String
        Get
            Return bCelosen
        End Get
        Set(ByVal Value As String)
            Dim Promena As String = Trim(Value)
            If Promena <> bCelosen Then
                bCelosen = Promena
                ObrabCepnat(True)
            End If
        End Set
    End Property

    Public Property Zatvoren() As String
        Get
            Return bZatv
        End Get
        Set(ByVal Value As String)
            Dim Promena As String = Trim(Value)
            If Promena <> bZatv Then
                bZatv = Promena
                ObrabCepnat(True)
            End If
        End Set
    End Property

    Public Property Izmenet() As String
        Get
            Return bIzmenet
        End Get
        Set(ByVal Value As String)
            Dim Promena As String = Trim(Value)
            If Promena <> bIzmenet Then
                bIzmenet = Promena
                ObrabCepnat(True)
            End If
        End Set
    End Property


    Public Property Sifra_dokK() As String
        Get
            Return bSifDokK
        End Get
        Set(ByVal Value As String)
            Dim Promena As String = Trim(Value)
            If Promena <> bSifDokK Then
                bSifDokK = Promena
                ObrabCepnat(True)
            End If
        End Set
    End Property

    Public Property Sifra_dokV() As String
        Get
            Return Me.bSifDokV
        End Get
        Set(ByVal Value As String)
            Dim Promena As String = Trim(Value)
            If Promena <> bSifDokV Then
                bSifDokV = Promena
                ObrabCepnat(True)
            End If
        End Set
    End Property

    Public Property Broj_dok_k() As Integer
        Get
            Return Me.bBrDokKus
        End Get
        Set(ByVal Value As Integer)
            ' Integer values are compared directly, with no trimming. Assigning the current number
            ' is a no-op.
            Dim Promena As Integer = Value
            If Promena <> bBrDokKus Then
                bBrDokKus = Promena
                ObrabCepnat(True)
            End If
        End Set
    End Property

    Public Property Broj_dok_v() As Integer
        Get
            Return Me.bBrDokVis
        End Get
        Set(ByVal Value As Integer)
            Dim Promena As Integer = Value
            If Promena <> bBrDokVis Then
                bBrDokVis = Promena
                ObrabCepnat(True)
            End If
        End Set
    End Property

    Public Property Sifra_Kup() As String
        Get
            Return Me.bSifra_Kup
        End Get
        Set(ByVal Value As String)
            ' An empty string here is later sent as NULL by ParamOpst.
            Dim Promena As String = Trim(Value)
            If Promena <> bSifra_Kup Then
                bSifra_Kup = Promena
                ObrabCepnat(True)
            End If
        End Set
    End Property


#End Region

End Class
