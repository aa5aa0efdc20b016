' Builds DataGrid column layouts and matching DataTable columns from an XML description file named
' after a procedure. NajdiGridParam reads modPrv.PatekaXml plus sImeProc plus ".xml" one element
' at a time. It copies file-level attributes into its ByRef outputs and passes each column element
' to DodajKolonaGrid. DodajKolonaGrid adds any computed, running-total and start-value columns to
' the DataTable, appends a DataGridMojColumnStyle to the table style and fills in that style's
' metadata. GridVratiTip maps the one-letter type codes S, N and D to .NET types for both.
Imports System.Data.SqlServerCe

Public Class DataGridIfc

    ''' <summary>
    ''' Fallback width in characters when a column element has no Sirina attribute; DefSirinaTocki
    ''' is the fallback width in pixels when the computed width is not positive.
    ''' </summary>
    Private Const DefSirinaChar As Integer = 10
    Private Const DefSirinaTocki As Integer = 70

    'i vo nastani citaj go .XML dokumentot
    Public Shared Function NajdiGridParam(ByVal Tabelata As DataTable, ByVal sImeProc As String, ByVal NasRasporedKoloni As System.Windows.Forms.DataGridTableStyle, ByVal ProsecnaSirinaChar As Integer, ByVal dgIzvSega As NasDataGrid, ByRef SubGrPo As String, ByRef ForsPrazenRedPoSubGr As String, ByRef KojTipIzv As String, ByRef CrTabKlucRed As String, ByRef CrTabKlucRedTipovi As String, ByRef CrTabKlucKol As String, ByRef CrTabPodatoci As String, ByRef CrTabPodatTipovi As String, ByRef CrTabOstPod As String, ByRef CrTabOstPodTipovi As String) As Boolean

        ' Adds the String column xxxsum12 before any others; a second call on the same DataTable
        ' throws, because DataTable rejects duplicate column names.
        DodajFlagKolona(Tabelata)

        Dim DaliSumaM As String
        Dim DaliEditabilnoM As String
        Dim KODM As String
        Dim FORMULATekM As String
        Dim NASLOVm As String
        Dim FORMULAPOCM As String
        Dim ImeIdM As String
        Dim PocVreMali As String
        Dim SirinaM As Integer
        Dim FormatStrM As String
        Dim KojTipM As String
        Dim iprgr As Integer
        Dim FontM As String
        Dim RTotalM As String
        Dim RTOrigPole As String
        Dim TugaVlez As String

        Dim NajdeProcMaster As Boolean
        Dim Barem_Edna_Kol_Najdena As Boolean

        ' Column index counter: it starts at -1 so the first ImeId element gets index 0, which
        ' matches that column's position in the table style's column collection.
        iprgr = -1

        NajdeProcMaster = False

        ' There is no Catch here, so a missing or malformed file throws out to the caller.
        Dim xtx As New System.Xml.XmlTextReader(modPrv.PatekaXml + sImeProc + ".xml")
        ' With no resolver, the reader does not fetch external resources such as DTDs that the
        ' file refers to.
        xtx.XmlResolver = Nothing
        Try
        While (xtx.Read())
            If xtx.NodeType = System.Xml.XmlNodeType.Element Then
                If (xtx.HasAttributes) Then
                    ' Attributes are tested in the order SubGr, KojTipIzv, CrTabKlucRed, ImeId,
                    ' and an element is handled only by the first one it carries; an element with
                    ' both SubGr and ImeId therefore produces no column.
                    If xtx.MoveToAttribute("SubGr") Then
                        SubGrPo = xtx.Value
                        If xtx.MoveToAttribute("ForsPrazenRed") Then
                            ForsPrazenRedPoSubGr = xtx.Value
                        Else
                            ForsPrazenRedPoSubGr = ""
                        End If
                    ElseIf xtx.MoveToAttribute("KojTipIzv") Then
                        KojTipIzv = xtx.Value
                    ElseIf xtx.MoveToAttribute("CrTabKlucRed") Then
                        CrTabKlucRed = xtx.Value
                        If xtx.MoveToAttribute("CrTabKlucKol") Then
                            CrTabKlucKol = xtx.Value
                        Else
                            CrTabKlucKol = ""
                        End If
                        If xtx.MoveToAttribute("CrTabPodatoci") Then
                            CrTabPodatoci = xtx.Value
                        Else
                            CrTabPodatoci = ""
                        End If
                        If xtx.MoveToAttribute("CrTabPodatTip") Then
                            CrTabPodatTipovi = xtx.Value
                        Else
                            CrTabPodatTipovi = ""
                        End If
                        If xtx.MoveToAttribute("CrTabKlucRedTip") Then
                            CrTabKlucRedTipovi = xtx.Value
                        Else
                            CrTabKlucRedTipovi = ""
                        End If
                        If xtx.MoveToAttribute("CrTabOstPod") Then
                            CrTabOstPod = xtx.Value
                        Else
                            CrTabOstPod = ""
                        End If
                        If xtx.MoveToAttribute("CrTabOstPodTip") Then
                            CrTabOstPodTipovi = xtx.Value
                        Else
                            CrTabOstPodTipovi = ""
                        End If
                    ElseIf xtx.MoveToAttribute("ImeId") Then
                        ' Each element carrying ImeId describes one grid column; missing
                        ' attributes fall back to defaults such as width DefSirinaChar, DaliSuma
                        ' "N", type "S" and Rtotal "N".
                        ImeIdM = xtx.Value
                        NajdeProcMaster = True
                        iprgr += 1

                        If xtx.MoveToAttribute("Naslov") Then
                            NASLOVm = xtx.Value
                        Else
                            NASLOVm = ""
                        End If
                        ' pa tek ako postoi
                        If xtx.MoveToAttribute("Formula") Then
                            FORMULATekM = xtx.Value
                        Else
                            FORMULATekM = ""
                        End If
                        If xtx.MoveToAttribute("FormulaPoc") Then
                            FORMULAPOCM = xtx.Value
                        Else
                            FORMULAPOCM = ""
                        End If
                        If xtx.MoveToAttribute("PocVr") Then
                            PocVreMali = xtx.Value
                        Else
                            PocVreMali = ""
                        End If

                        If xtx.MoveToAttribute("Sirina") Then
                            ' Konv.ObjVoInt converts the attribute text; a result of zero or less
                            ' later makes DodajKolonaGrid use the fixed DefSirinaTocki width.
                            SirinaM = Konv.ObjVoInt(xtx.Value)
                        Else
                            SirinaM = DefSirinaChar
                        End If
                        If xtx.MoveToAttribute("FormatStr") Then
                            FormatStrM = xtx.Value
                        Else
                            FormatStrM = ""
                        End If
                        If xtx.MoveToAttribute("DaliSuma") Then
                            DaliSumaM = xtx.Value
                        Else
                            DaliSumaM = "N"
                        End If
                        If xtx.MoveToAttribute("KojTip") Then
                            KojTipM = xtx.Value
                        Else
                            KojTipM = "S"
                        End If
                        If xtx.MoveToAttribute("Font") Then
                            FontM = xtx.Value
                        Else
                            FontM = ""
                        End If
                        If xtx.MoveToAttribute("Kod") Then
                            KODM = xtx.Value
                        Else
                            KODM = ""
                        End If
                        If xtx.MoveToAttribute("Rtotal") Then
                            RTotalM = xtx.Value
                        Else
                            RTotalM = "N"
                        End If
                        If xtx.MoveToAttribute("RTOrigPole") Then
                            RTOrigPole = xtx.Value
                        Else
                            RTOrigPole = ""
                        End If
                        If xtx.MoveToAttribute("Gedit") Then
                            DaliEditabilnoM = xtx.Value
                        Else
                            DaliEditabilnoM = ""
                        End If
                        If xtx.MoveToAttribute("Tuga") Then
                            TugaVlez = xtx.Value
                        Else
                            TugaVlez = ""
                        End If
                        DodajKolonaGrid(Tabelata, NasRasporedKoloni, dgIzvSega, ProsecnaSirinaChar, iprgr, ImeIdM, NASLOVm, FORMULATekM, FORMULAPOCM, SirinaM, DaliSumaM, KojTipM, FontM, KODM, RTotalM, RTOrigPole, DaliEditabilnoM, PocVreMali, FormatStrM, TugaVlez)
                    End If
                End If
                ' Moves the reader from the attribute it last visited back to the element node, so
                ' the next Read advances from the element rather than from an attribute.
                xtx.MoveToElement()
            End If
        End While
        Finally
            ' Closes the file on every exit from the loop, including exceptions raised inside
            ' DodajKolonaGrid.
            xtx.Close()
        End Try

        Return NajdeProcMaster
    End Function

    Private Shared Sub DodajFlagKolona(ByVal Tabelata As DataTable)
        Tabelata.Columns.Add("xxxsum12", System.Type.GetType("System.String"))
    End Sub

    ''' <summary>
    ''' Overload for callers that need only the type; the found flag is discarded.
    ''' </summary>
    Public Shared Function GridVratiTip(ByVal MojKojTip As String) As System.Type
        Dim PomBool As Boolean
        Return GridVratiTip(MojKojTip, PomBool)
    End Function
    ''' <summary>
    ''' Maps "S" to String, "N" to Decimal and "D" to DateTime; any other code, including an empty
    ''' one, falls back to String and sets NajdeTocenTip to False so callers can tell the fallback
    ''' apart.
    ''' </summary>
    Public Shared Function GridVratiTip(ByVal MojKojTip As String, ByRef NajdeTocenTip As Boolean) As System.Type
        NajdeTocenTip = True
        If MojKojTip = "S" Then
            GridVratiTip = System.Type.GetType("System.String")
        ElseIf MojKojTip = "N" Then
            GridVratiTip = System.Type.GetType("System.Decimal")
        ElseIf MojKojTip = "D" Then
            GridVratiTip = System.Type.GetType("System.DateTime")
        Else
            NajdeTocenTip = False
            GridVratiTip = System.Type.GetType("System.String")
        End If
    End Function

    ''' <summary>
    ''' Adds the column described by one ImeId element: DataTable columns where needed for computed,
    ''' running-total and start values, plus a DataGridMojColumnStyle at position wIndex in the
    ''' table style. wIndex must equal the number of styles already in NasRasporedKoloni; otherwise
    ''' Item(wIndex) below configures a different column.
    ''' </summary>
    Private Shared Sub DodajKolonaGrid(ByVal Tabelata As DataTable, ByVal NasRasporedKoloni As System.Windows.Forms.DataGridTableStyle, ByVal dgIzvSega As NasDataGrid, ByVal ProsecnaSirinaChar As Integer, ByVal wIndex As Integer, ByVal MojImeId As String, ByVal MojNaslov As String, ByVal MojFormula As String, ByVal MojFormulaPoc As String, ByVal MojSirina As Integer, ByVal MojDaliSuma As String, ByVal MojKojTip As String, ByVal MojFont As String, ByVal MojKod As String, ByVal MojRTotal As String, ByVal MojRTOrigPole As String, ByVal MojDaliEdit As String, ByVal MojPocVr As String, ByVal MojFormatStr As String, ByVal MojTugaSifra As String)

        Dim ImeIdStr As String = MojImeId
        Dim DaliSumaStr As String = MojDaliSuma
        Dim OrigRTStr As String = MojRTOrigPole
        Dim KolFormulaTek As String = MojFormula
        Dim DaliForRtot As String
        Dim BoolPoVal As Boolean

        Dim myGridTableStylesCollection As System.Windows.Forms.GridColumnStylesCollection
        myGridTableStylesCollection = NasRasporedKoloni.GridColumnStyles

        Dim DaliEditNaPolinjata As Boolean
        DaliEditNaPolinjata = False
        ' Edit codes "D" and "P" make the column editable; any other value leaves it read-only.
        If (MojDaliEdit = "D") OrElse (MojDaliEdit = "P") Then DaliEditNaPolinjata = True

        Dim NasaKolona As New DataGridMojColumnStyle(DaliEditNaPolinjata, dgIzvSega, False, MojTugaSifra)

        ' A DataTable column is added here only for a formula column or edit code "P"; other
        ' columns get none. An unknown type code cancels both, so no column is added.
        If MojFormula <> "" OrElse MojDaliEdit = "P" Then
            Dim PodatTipKol As System.Type
            PodatTipKol = GridVratiTip(MojKojTip, BoolPoVal)

            If BoolPoVal = False Then
                MojFormula = ""
                MojDaliEdit = "N"
            End If

            If MojFormula <> "" OrElse MojDaliEdit = "P" Then
                ' The three-argument Add creates an expression column whose value DataTable
                ' computes from MojFormula; with an empty formula and code "P", it is a plain
                ' column the user can fill.
                Tabelata.Columns.Add(MojImeId, PodatTipKol, MojFormula)
            End If
        End If

        ' Running totals apply only to numeric columns. For ImeId "Iznos", a Decimal column
        ' "rt__Iznos" is added and becomes the grid mapping, and the style gets no sum and no
        ' formula. OrigRTStr names the source: RTOrigPole for a plain column, or "Iznos" itself
        ' for a formula column.
        If MojRTotal = "D" AndAlso MojKojTip = "N" Then
            ImeIdStr = "rt__" + MojImeId
            If MojFormula = "" Then
                OrigRTStr = MojRTOrigPole
            Else
                OrigRTStr = MojImeId
            End If

            DaliSumaStr = "N"
            KolFormulaTek = ""
            DaliForRtot = "D"
            Tabelata.Columns.Add(ImeIdStr, System.Type.GetType("System.Decimal"))
        Else
            DaliForRtot = "N"
            OrigRTStr = ""
        End If

        ' A start-value column named "pc__" plus the mapped name is added only for a formula
        ' column with PocVr "D"; running-total columns never get one, because KolFormulaTek was
        ' cleared above.
        If Not KolFormulaTek = "" And MojPocVr = "D" Then
            Dim ImePocVrStr As String
            ImePocVrStr = "pc__" + ImeIdStr
            Tabelata.Columns.Add(ImePocVrStr, System.Type.GetType("System.Decimal"))
        End If
        'ova vnatre nikogas da ne e '' zosto e identification name

        myGridTableStylesCollection.Add(NasaKolona)
        ' Width is MojSirina characters times ProsecnaSirinaChar pixels: Sirina 12 with an average
        ' of 6 gives 72, and a width of 0 or less uses DefSirinaTocki.
        With myGridTableStylesCollection.Item(wIndex)
            .MappingName = ImeIdStr
            .HeaderText = ResNasi.UslDaj(MojNaslov)
            If MojSirina > 0 Then
                .Width = MojSirina * ProsecnaSirinaChar
            Else
                .Width = DefSirinaTocki
            End If
            .NullText = ""
        End With

        ' Copies the column's metadata onto the style; KojTipNumeric is always "B" here, and
        ' RTotal is "D" only for running-total columns.
        With NasaKolona
            .ImeId = ImeIdStr
            .KojTipPodatoci = MojKojTip
            .KojTipNumeric = "B"
            .DaliSuma = DaliSumaStr
            .Kod = MojKod
            .FormulaTek = KolFormulaTek
            .FormulaNaPocSost = MojFormulaPoc
            .RTotal = DaliForRtot
            .OrigPoleZaRTotal = OrigRTStr
            .KolonaVoGridot = wIndex
            .PocVr = MojPocVr
            .FormatStr = MojFormatStr
        End With

        myGridTableStylesCollection = Nothing
    End Sub

End Class
