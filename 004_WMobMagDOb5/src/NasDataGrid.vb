''' <summary>
''' Binds a DataTable to the grid and turns it into a report: an optional opening-balance row at the
''' top, running totals, per-group subtotals with optional blank separator rows, and a grand-total
''' row at the end. GridSredi loads the column layout and grouping options through
''' DataGridIfc.NajdiGridParam and passes them to IzvrsiPresmetki. Only after that does it attach
''' the table style and data source. Each row IzvrsiPresmetki adds is tagged in the table's xxxsum12
''' column ("I" opening, "P" subtotal or blank, "S" total), and rewritten column expressions test
''' that tag. The row helpers all edit the table held in gTabelata.
''' </summary>
Public Class NasDataGrid
    Inherits System.Windows.Forms.DataGrid

#Region " "
    Public Delegate Sub FilterTabela(ByVal Tabela As DataTable)

    Public Sub New(ByVal DaliDviziDesnoNaEnter As Boolean)
        MyBase.New()
        Me.bDviziDesnoNaEnter = DaliDviziDesnoNaEnter
    End Sub
    Private bDozvoliNavigacija As Boolean = True

#End Region 'Svojstva

#Region " "

    ''' <summary>
    ''' Number of blank rows DodajPrazenRed appends per call.
    ''' </summary>
    Private Const KolkuZgol As Integer = 10

    Private bDviziDesnoNaEnter As Boolean
    Private WithEvents gTabelata As DataTable

    Public Sub PostaviTabela(ByVal wTabela As DataTable)
        gTabelata = wTabela
        Return
    End Sub
    Public Sub BrisiTabela()
        gTabelata.Clear()

        Return
    End Sub
    ''' <summary>
    ''' Removes the row at the zero-based index, then AcceptChanges commits every pending change in
    ''' the table, not only this removal.
    ''' </summary>
    Public Sub BrisiRed(ByVal KojRedNulaBaziran As Integer)
        gTabelata.Rows.RemoveAt(KojRedNulaBaziran)
        gTabelata.AcceptChanges()
        Return
    End Sub
    ''' <summary>
    ''' Inserts an empty row at the zero-based position and shifts later rows down; a position past
    ''' the end appends instead.
    ''' </summary>
    Public Sub InsertRed(ByVal KojRedNulaBaziran As Integer)
        Dim NN As DataRow
        NN = gTabelata.NewRow
        gTabelata.Rows.InsertAt(NN, KojRedNulaBaziran)
        gTabelata.AcceptChanges()

        Return
    End Sub
    ''' <summary>
    ''' Appends KolkuZgol empty rows and commits them, so a table with 3 rows ends with 13, all in
    ''' the Unchanged state.
    ''' </summary>
    Public Sub DodajPrazenRed()
        Dim i As Integer, N As DataRow
        For i = 1 To KolkuZgol
            N = gTabelata.NewRow
            gTabelata.Rows.Add(N)
        Next
        gTabelata.AcceptChanges()

        Return
    End Sub

    ''' <summary>
    ''' Runs the calculations on TabelaPolna itself, so the caller's table gains the report rows and
    ''' rewritten expressions. acIdSumi returns the ids of the summed columns. Returns False,
    ''' leaving the grid unbound, when the layout cannot be loaded or loading throws.
    ''' </summary>
    Public Function GridSredi(ByVal ImeNaTabelata As String, _
                                      ByVal ImeNaXML As String, _
                                      ByVal TabelaPolna As DataTable, _
                                      ByVal acSpremniVrednosti() As Object, _
                                      ByVal SufiksXml As String, _
                                      ByVal FiltSredi As FilterTabela, _
                                      ByVal Skrati1Grupi As Boolean, _
                                      ByRef acIdSumi() As String _
                             ) As Boolean
        Dim NasRasporedKoloni As New DataGridTableStyle
        Dim sPoGrupiraj As String
        Dim sPrazenRedPoSubGr As String
        Dim sPoleOrderBy As String
        Dim sPoleFilter As String
        Dim sPoleFilter1 As String
        Dim sPoleFilter2 As String
        Dim sPoleFilter3 As String
        Dim sPoleFilter4 As String
        Dim sPoleFilter5 As String
        Dim sWImeTabela As String
        Dim sImeXmlFajl As String

        gTabelata = TabelaPolna
        Me.RowHeadersVisible = False
        NasRasporedKoloni.MappingName = ImeNaTabelata
        Try
            ' An empty suffix uses the base name; otherwise base "A" with suffix "B" reads the
            ' layout named "A_B".
            If SufiksXml = "" Then
                sImeXmlFajl = ImeNaXML
            Else
                sImeXmlFajl = ImeNaXML & "_" & SufiksXml

            End If
            ' The grouping list and blank-row option left in sPoGrupiraj and sPrazenRedPoSubGr
            ' drive the grouping in IzvrsiPresmetki.
            If Not DataGridIfc.NajdiGridParam(gTabelata, _
                                              sImeXmlFajl, _
                                              NasRasporedKoloni, _
                                              5, _
                                              Me, _
                                              sPoGrupiraj, _
                                              sPrazenRedPoSubGr, _
                                              sPoleOrderBy, _
                                              sPoleFilter1, _
                                              sPoleFilter2, _
                                              sPoleFilter3, _
                                              sPoleFilter4, _
                                              sPoleFilter5, _
                                              sPoleFilter, _
                                              sWImeTabela _
                                      ) Then
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, ResNasi.Daj("gr-param-report"))
            Return False
        End Try

        IzvrsiPresmetki(gTabelata, _
                        NasRasporedKoloni, _
                        sPoGrupiraj, _
                        sPrazenRedPoSubGr, _
                        acSpremniVrednosti, _
                        Skrati1Grupi, _
                        acIdSumi _
                      )
        ' The style is added only after IzvrsiPresmetki has changed rows and column expressions,
        ' so the grid binds to the finished table.
        With Me
            .TableStyles.Add(NasRasporedKoloni)
            .DataSource = gTabelata
        End With

        Return True
    End Function
#End Region 'Interfejs


    ''' <summary>
    ''' Works in four passes over Tabela: pick the summed columns, insert the opening row, run
    ''' totals over every row, then group and append the grand total. The table needs an xxxsum12
    ''' column, and a pc__ column for each computed column that takes an opening value.
    ''' </summary>
    Private Shared Sub IzvrsiPresmetki( _
                                        ByVal Tabela As DataTable, _
                                        ByVal NasRasporedKoloni As DataGridTableStyle, _
                                        ByVal GrupiranjePo As String, _
                                        ByVal ForsPrazenRedPoSubGr As String, _
                                        ByVal acSpremniVrednosti() As Object, _
                                        ByVal Skrati1Grupi As Boolean, _
                                        ByRef acIdSumi() As String _
                            )

        Dim i As Integer
        Dim j As Integer
        Dim maxSum As Integer
        Dim NC As DataGridMojColumnStyle
        Dim acColId() As String
        Dim adSumi() As Decimal
        Dim adSumiGrupa() As Decimal
        Dim abColSuma() As Boolean
        Dim maxColSum As Integer = -1
        Dim acColRTotal() As String
        Dim NR As DataRow, RI As DataRow
        Dim sPoleId As String
        Dim dVredPole As Decimal

        ' A column is summed when DaliSuma is "D" (sum) or "P" (average), or when RTotal is "D"
        ' (running total fed from OrigPoleZaRTotal); all parallel arrays grow together so index j
        ' means the same column in each.
        For Each NC In NasRasporedKoloni.GridColumnStyles
            If NC.DaliSuma = "D" OrElse NC.DaliSuma = "P" Then
            ElseIf NC.RTotal <> "D" Then
                Continue For
            End If
            maxColSum = maxColSum + 1
            ReDim Preserve acColId(maxColSum)
            ReDim Preserve adSumi(maxColSum)
            ReDim Preserve adSumiGrupa(maxColSum)
            ReDim Preserve abColSuma(maxColSum)
            ReDim Preserve acColRTotal(maxColSum)
            acColId(maxColSum) = NC.ImeId
            adSumi(maxColSum) = 0
            If NC.RTotal = "D" Then
                abColSuma(maxColSum) = True
                acColRTotal(maxColSum) = NC.OrigPoleZaRTotal
            Else
                abColSuma(maxColSum) = False
            End If
        Next
        ' Passes the same array back to the caller; it stays Nothing when no column qualifies.
        acIdSumi = acColId

        ' acSpremniVrednosti holds name/value pairs for the opening-balance row, which is built
        ' only when the array is given.
        If Not acSpremniVrednosti Is Nothing Then
            NR = Tabela.NewRow
            NR("xxxsum12") = "I"
            For Each NC In NasRasporedKoloni.GridColumnStyles
                sPoleId = NC.ImeId
                If NC.PocVr <> "D" Then
                ElseIf NC.FormulaTek = "" Then
                    StaviPocSost(sPoleId, acSpremniVrednosti, NR, sPoleId)
                ElseIf NC.FormulaNaPocSost = "D" Then
                    'ne treba da ja menuva vistinskata pole
                Else
                    'vo vistinskata pole da ja stavi originalna
                    Dim sPOri As String
                    Dim sPPoc As String
                    ' For a computed column with expression "A-B" this becomes iif
                    ' (xxxsum12='I',pc__X,A-B), so only the opening row shows the stored value
                    ' held in pc__X.
                    sPOri = Tabela.Columns(sPoleId).Expression
                    sPPoc = "pc__" & sPoleId
                    Tabela.Columns(sPoleId).Expression = "iif (xxxsum12='I'," & sPPoc & "," & sPOri & ")"
                    StaviPocSost(sPoleId, acSpremniVrednosti, NR, sPPoc)
                End If
            Next
            ' Inserted first so the running totals below start from the opening values.
            Tabela.Rows.InsertAt(NR, 0)
        End If
        maxSum = Tabela.Rows.Count
        ' Running-total columns get the cumulative sum of their source field, e.g. source 5, 3, 2
        ' gives 5, 8, 10; other summed columns only add into adSumi for the grand total.
        For i = 0 To maxSum - 1
            RI = Tabela.Rows(i)
            For j = 0 To maxColSum
                If abColSuma(j) Then
                    dVredPole = Konv.ObjVoDec(RI.Item(acColRTotal(j)))
                    adSumi(j) = adSumi(j) + dVredPole
                    RI.Item(acColId(j)) = adSumi(j)
                Else
                    dVredPole = Konv.ObjVoDec(RI.Item(acColId(j)))
                    adSumi(j) = adSumi(j) + dVredPole
                End If
            Next 'j
            RI = Nothing
        Next 'i

        ' Loop limit for grouping; subtotal and blank inserts raise it through ByRef so the loop
        ' still reaches every data row.
        Dim iObrab As Integer = maxSum

        If GrupiranjePo <> "" Then
            Dim nGrupi As Integer
            Dim acGrupi() As String
            Dim acBeseGroup() As String
            Dim wKoi As Integer 'rang na grupa vo vkupna grupa, od otpospecnita do detalnata
            Dim KoiReddGrupiran As DataRow

            ' Space-separated column names form a composite key, e.g. "a b" gives two names and
            ' nGrupi 1, the last index.
            acGrupi = GrupiranjePo.Split(" "c)
            NulSum(adSumiGrupa)
            wKoi = 0
            nGrupi = UBound(acGrupi)
            ReDim acBeseGroup(nGrupi)
            ' The starting key is all empty strings, so a first row with empty group values counts
            ' as continuing the current group, and a first row with other values only takes its key.
            InicGrupa(nGrupi, acBeseGroup)
            i = 0
            While i <= iObrab - 1
                ' wKoi is 0 only before the first group has any rows, so nothing is emitted then;
                ' with Skrati1Grupi a single-row group gets no subtotal, only a blank row when the
                ' option is "D".
                If Not IstaEGrupata(nGrupi, acBeseGroup, acGrupi, Tabela.Rows(i)) Then
                    If wKoi = 0 Then
                    ElseIf wKoi > 1 OrElse Not Skrati1Grupi Then
                        Dim DaliPrazenRedInsert As Boolean = True
                        If ForsPrazenRedPoSubGr = "N" Then
                            DaliPrazenRedInsert = False
                        End If

                        ' Inserts at i and advances i and iObrab, so i again points at the row
                        ' that started the new group.
                        DodajSubTotal(nGrupi, Tabela, acBeseGroup, acGrupi, NasRasporedKoloni, acColId, adSumiGrupa, i, iObrab, DaliPrazenRedInsert, wKoi)
                    Else
                        If ForsPrazenRedPoSubGr = "D" Then
                            DodajSubPrazenRed(Tabela, i, iObrab)
                        End If
                    End If
                    NulSum(adSumiGrupa)
                    wKoi = 0
                    PamtiNovaGrupa(nGrupi, acBeseGroup, acGrupi, Tabela.Rows(i))
                End If
                wKoi = wKoi + 1
                KoiReddGrupiran = Tabela.Rows(i)
                ' Running-total columns are skipped, so group sums hold only plain column sums.
                For j = 0 To maxColSum
                    If abColSuma(j) Then
                    Else
                        dVredPole = Konv.ObjVoDec(KoiReddGrupiran.Item(acColId(j)))
                        adSumiGrupa(j) = adSumiGrupa(j) + dVredPole
                    End If
                Next 'j
                KoiReddGrupiran = Nothing
                i = i + 1
            End While
            ' Closes the last group without a trailing blank row; on an empty table with
            ' Skrati1Grupi False this still adds one zero subtotal under the empty key.
            If wKoi > 1 OrElse Not Skrati1Grupi Then
                DodajSubTotal(nGrupi, Tabela, acBeseGroup, acGrupi, NasRasporedKoloni, acColId, adSumiGrupa, i, iObrab, False, wKoi)
            End If
        End If
        RI = Tabela.NewRow
        RI("xxxsum12") = "S"
        For Each NC In NasRasporedKoloni.GridColumnStyles
            Dim dPresmSumaGrup As Decimal
            sPoleId = NC.ImeId
            If NC.DaliSuma = "D" OrElse NC.DaliSuma = "P" Then
            ElseIf NC.RTotal <> "D" Then
                Continue For
            End If
            For i = 0 To maxColSum
                If acColId(i) = sPoleId Then
                    dPresmSumaGrup = adSumi(i)
                    ' Averages divide by maxSum, the row count taken before subtotals were
                    ' inserted and including the opening row, e.g. a sum of 30 over 3 rows gives
                    ' 10.
                    If NC.DaliSuma = "P" AndAlso maxSum > 0 Then
                        dPresmSumaGrup = dPresmSumaGrup / maxSum
                    End If
                    If NC.FormulaTek = "" Then
                        RI(sPoleId) = dPresmSumaGrup
                    Else
                        Dim ssST As String
                        Dim sFormat As String
                        Dim ssSG As String

                        ssST = Tabela.Columns(sPoleId).Expression
                        sFormat = ""
                        ' Invariant culture keeps a dot as the decimal separator, which the
                        ' DataColumn expression syntax needs.
                        ssSG = dPresmSumaGrup.ToString(sFormat, Globalization.CultureInfo.InvariantCulture)
                        Tabela.Columns(sPoleId).Expression = "iif (xxxsum12='S'," & ssSG & "," & ssST & ")"
                    End If
                    Exit For
                End If
            Next 'i
        Next
        Tabela.Rows.Add(RI)

    End Sub

    ''' <summary>
    ''' Scans the array two items at a time as name, value pairs and matches names
    ''' case-insensitively. For example, {"Iznos", 100, "Kol", 5} with "kol" matches at index 2 and
    ''' writes 5. A trailing name without a value is ignored, and no match leaves the field unset.
    ''' </summary>
    Private Shared Sub StaviPocSost(ByVal wImePole As String, ByVal acSpremniVrednosti() As Object, ByVal NovRed As DataRow, ByVal wVoImeStavi As String)
        Dim i As Integer
        Dim maxSpremn As Integer
        Dim ImePoleDolen As String

        i = 0
        maxSpremn = UBound(acSpremniVrednosti)
        ImePoleDolen = wImePole.ToLower
        While i + 1 <= maxSpremn
            If acSpremniVrednosti(i).ToString.ToLower = ImePoleDolen Then
                NovRed(wVoImeStavi) = Konv.ObjVoDec(acSpremniVrednosti(i + 1))
                Exit While
            End If
            i = i + 2
        End While
    End Sub

    ''' <summary>
    ''' Resets the current group key to empty strings so the next comparison starts fresh.
    ''' </summary>
    Public Shared Sub InicGrupa(ByVal nGrupi As Integer, ByVal acBeseGroup() As String)
        Dim wBroj As Integer
        For wBroj = 0 To nGrupi
            acBeseGroup(wBroj) = ""
        Next

    End Sub
    ''' <summary>
    ''' Zeroes each element in place; a Nothing array is left as it is.
    ''' </summary>
    Public Shared Sub NulSum(ByVal acSuma() As Decimal)
        Dim wBroj As Integer
        If acSuma Is Nothing Then
            wBroj = -1
        Else
            wBroj = UBound(acSuma)
        End If
        Dim wTek As Integer = 0
        While wTek <= wBroj
            acSuma(wTek) = 0
            wTek = wTek + 1
        End While

    End Sub
    ''' <summary>
    ''' Compares the trimmed text of each group column against the stored key and stops at the first
    ''' difference; DBNull values compare as empty strings.
    ''' </summary>
    Public Shared Function IstaEGrupata( _
                                        ByVal nGrupi As Integer, _
                                        ByVal acBeseGroup() As String, _
                                        ByVal acGrupi() As String, _
                                        ByVal TekRedica As DataRow _
                             ) As Boolean
        Dim wTek As Integer = 0

        While wTek <= nGrupi
            If TekRedica.Item(acGrupi(wTek)).ToString.Trim <> acBeseGroup(wTek) Then
                Return False
            End If
            wTek = wTek + 1
        End While
        Return True
    End Function
    ''' <summary>
    ''' Builds a "P" row that carries the closed group's key, its sums, and averages divided by the
    ''' group's row count. Computed columns are left to their expressions. The row goes in at
    ''' wIndex, and wIndex and wKolku are advanced for the caller's loop.
    ''' </summary>
    Private Shared Sub DodajSubTotal(ByVal nGrupi As Integer, _
                                 ByVal Tabela As DataTable, _
                                 ByVal acBeseGroup() As String, _
                                 ByVal acGrupi() As String, _
                                 ByVal NasRasporedKoloni As DataGridTableStyle, _
                                 ByVal IdSumi() As String, _
                                 ByVal TekSumaSub() As Decimal, _
                                 ByRef wIndex As Integer, _
                                 ByRef wKolku As Integer, _
                                 ByVal DaliPrazenRed As Boolean, _
                                 ByVal KolkuVoGrupata As Integer _
                           )
        Dim iM As Integer
        Dim NC As DataGridMojColumnStyle
        Dim RedSub As DataRow
        Dim maxSum As Integer
        Dim sPoleId As String
        Dim vrZaInsert As Decimal

        RedSub = Tabela.NewRow
        RedSub("xxxsum12") = "P"
        PrikaziGrupa(nGrupi, acBeseGroup, acGrupi, RedSub)
        If IdSumi Is Nothing Then
            maxSum = -1
        Else
            maxSum = UBound(IdSumi)
        End If
        For Each NC In NasRasporedKoloni.GridColumnStyles
            sPoleId = NC.ImeId
            If NC.DaliSuma = "D" OrElse NC.DaliSuma = "P" Then
            ElseIf NC.RTotal <> "D" Then
                Continue For
            End If
            For iM = 0 To maxSum
                If IdSumi(iM) = sPoleId Then
                    vrZaInsert = TekSumaSub(iM)
                    If NC.DaliSuma = "P" AndAlso KolkuVoGrupata > 0 Then
                        vrZaInsert = vrZaInsert / KolkuVoGrupata
                    End If
                    If NC.FormulaTek = "" Then
                        RedSub(sPoleId) = vrZaInsert
                    End If
                    Exit For
                End If
            Next 'iM
        Next
        Tabela.Rows.InsertAt(RedSub, wIndex)
        wKolku = wKolku + 1
        wIndex = wIndex + 1
        If DaliPrazenRed Then
            DodajSubPrazenRed(Tabela, wIndex, wKolku)
        End If
    End Sub
    ''' <summary>
    ''' A blank separator row also tagged "P"; like DodajSubTotal it advances the caller's index and
    ''' limit by one.
    ''' </summary>
    Private Shared Sub DodajSubPrazenRed(ByVal Tabela As DataTable, ByRef wIndex As Integer, ByRef wKolku As Integer)
        Dim RedSub As DataRow
        RedSub = Tabela.NewRow
        RedSub("xxxsum12") = "P"
        Tabela.Rows.InsertAt(RedSub, wIndex)
        wKolku = wKolku + 1
        wIndex = wIndex + 1

    End Sub
    ''' <summary>
    ''' Stores the row's trimmed group values as the new current key, matching the trimming in
    ''' IstaEGrupata.
    ''' </summary>
    Private Shared Sub PamtiNovaGrupa(ByVal nGrupi As Integer, ByVal acBeseGroup() As String, ByVal acGrupi() As String, ByVal TekRedica As DataRow)
        Dim wTek As Integer = 0

        While wTek <= nGrupi
            acBeseGroup(wTek) = TekRedica.Item(acGrupi(wTek)).ToString.Trim
            wTek = wTek + 1
        End While
    End Sub

    ''' <summary>
    ''' Writes the stored key into the group columns of the subtotal row, so the subtotal shows
    ''' which group it closes.
    ''' </summary>
    Private Shared Sub PrikaziGrupa(ByVal nGrupi As Integer, ByVal acBeseGroup() As String, ByVal acGrupi() As String, ByVal TekRedica As DataRow)
        Dim wTek As Integer = 0

        While wTek <= nGrupi
            TekRedica.Item(acGrupi(wTek)) = acBeseGroup(wTek)
            wTek = wTek + 1
        End While

    End Sub
End Class
