' Keeps rotating XML snapshots of a DataSet in numbered files built from BazenDir, BaznoIme, a
' slot index and a 0/1 suffix. For example, slot 3 with suffix 0 is "\wmob\t30.xml". NajdiNovIndex
' sets the shared TekovenIndex and ToggleSuffix that ZapisiAkoTrebaXML then writes with.
' NajdiSpisokZapameteno lists the files that exist, and VratiOdXML loads a chosen one back.
Imports System.IO
Public Class Tmf

    Public Shared KolkuFilesVer As Integer = 9
    Public Shared NaKolkuStavkiZapisi As Integer = 1
    Public Shared BaznoIme As String = "t"
    Public Shared BazenDir As String = "\wmob\"
    Public Shared TekovenIndex As Integer = 1
    Public Shared ToggleSuffix As Integer = 1

    Public Shared Sub NajdiNovIndex()
        Dim wEdenFile As String
        Dim iInd As Integer
        Dim dtNajNov As Date
        Dim dtTekov As Date

        ' The search starts five days after today, so an existing file's time is normally older.
        ' The slot whose suffix-0 file has the oldest write time wins, and a slot whose time read
        ' throws is taken at once.
        dtNajNov = System.DateTime.Today.AddDays(5)
        For iInd = 1 To KolkuFilesVer
            wEdenFile = OdrediIme(iInd, 0)
            Try  'Dali postoi
                dtTekov = File.GetLastWriteTime(wEdenFile)
                If dtTekov < dtNajNov Then
                    dtNajNov = dtTekov
                    TekovenIndex = iInd
                End If
            Catch exOve As Exception
                TekovenIndex = iInd
                Exit For
            End Try
        Next

        ' Setting ToggleSuffix to 1 makes the first save after a new slot is chosen go to suffix
        ' 0.
        ToggleSuffix = 1
    End Sub

    Private Shared Function OdrediIme(ByVal wKoj As Integer, ByVal wToggle As Integer) As String
        OdrediIme = BazenDir & BaznoIme & wKoj.ToString & wToggle.ToString & ".xml"
    End Function

    Public Shared Function ZapisiAkoTrebaXML(ByVal wTekovnaStavka As Integer, _
                                         ByVal dsNekoj As DataSet) As Boolean
        Dim Ret As Boolean = True
        Dim decStavka As New Decimal(NaKolkuStavkiZapisi)

        ' Treba da zapisuvam prvo na pocetokot
        If Decimal.Remainder(wTekovnaStavka, decStavka) = decStavka - Decimal.One Then
            Try

                ' The suffix flips before each write, so saves alternate between the slot's two
                ' files and a write never touches the previous copy. On an exception False is
                ' returned with the suffix already flipped.
                If ToggleSuffix = 0 Then
                    ToggleSuffix = 1
                Else
                    ToggleSuffix = 0
                End If

                dsNekoj.WriteXml(OdrediIme(TekovenIndex, ToggleSuffix))
            Catch exOve As Exception
                'Prakani diskot 
                Ret = False
            End Try
        End If
        ZapisiAkoTrebaXML = Ret

    End Function

    Public Shared Function VratiOdXML(ByRef dsNekoj As DataSet, _
                                        ByVal wImeFileCelo As String) As Boolean

        ' The first table must exist. Its rows are cleared and accepted before ReadXml, so old
        ' rows are not kept. Read errors reach the caller.
        With dsNekoj

            .Tables(0).Rows.Clear()
            .Tables(0).AcceptChanges()
            .ReadXml(wImeFileCelo)   'From XML schema and XML data 

        End With
        VratiOdXML = True


    End Function

    ''' <summary>
    ''' Replaces the caller's dataset with one listing every snapshot file that exists, up to
    ''' KolkuFilesVer * 2 rows.
    ''' </summary>
    Public Shared Function NajdiSpisokZapameteno(ByRef dsPamti As DataSet) As Boolean
        Dim tbPamti As DataTable
        Dim wFileMoj As String
        Dim wBrSuf As Integer
        Dim j As Integer

        FormirajTabela(dsPamti)
        tbPamti = dsPamti.Tables(0)
        For j = 1 To KolkuFilesVer   ' Zapamten
            For wBrSuf = 0 To 1
                wFileMoj = OdrediIme(j, wBrSuf)
                Try  'Dali postoi
                    ' Continue For moves to the next suffix of the inner loop. A file whose time
                    ' cannot be read is skipped silently.
                    If Not File.Exists(wFileMoj) Then Continue For
                    Dim Datum As DateTime = File.GetLastWriteTime(wFileMoj)
                    Dim rP As DataRow = tbPamti.NewRow()
                    rP("ImeFile") = wFileMoj
                    rP("VremeFile") = Datum
                    tbPamti.Rows.Add(rP)
                Catch exOve As Exception
                End Try
            Next
        Next

        NajdiSpisokZapameteno = True

    End Function

    Public Shared Function FormirajTabela(ByRef dsPamti As DataSet) As Boolean
        ' Assigns a new DataSet through ByRef, replacing whatever the caller held.
        dsPamti = New DataSet
        With dsPamti
            Dim tbLok As DataTable = .Tables.Add("Pamti")
            Dim dcDod As DataColumn

            dcDod = New DataColumn("ImeFile", Type.GetType("System.String"))
            tbLok.Columns.Add(dcDod)
            dcDod = New DataColumn("VremeFile", Type.GetType("System.DateTime"))
            tbLok.Columns.Add(dcDod)

        End With

    End Function

End Class
