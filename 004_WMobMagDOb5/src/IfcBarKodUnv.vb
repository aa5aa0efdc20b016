''' <summary>
''' Chooses one device wrapper from the global KojUred and remembers which kind of code the caller
''' asked for. Each read from whichever wrapper is then raised as the event for that kind. Calls run
''' in this order: construct, AktBarKodCitac with a type, reads raise the matching event,
''' DeAktBarKodCitac with the same type, then ZavrsiBarKodCitac. When BarKodBlok is set, every
''' member except the shared prefix check returns at once and no wrapper is created.
''' </summary>
Public Class IfcBarKodUnv
    ''' <summary>
    ''' Each value selects one of the six ProcitanKod events raised in CistoProcitanKod.
    ''' </summary>
    Public Enum TipNaKod
        Komint
        Artikl
        SeriskiBrojOd
        SeriskiBrojDo
        ProdMest
        Objekt
    End Enum
    ''' <summary>
    ''' Set only by AktBarKodCitac. Its default is Komint, the first member, so a read before any
    ''' activation goes to ProcitanKodKomint.
    ''' </summary>
    Private bTipNaKod As TipNaKod
    Private WithEvents bBarKodUnitech As IfcBarKod
    Private WithEvents bBarKodDalsavan As IfcBarKodDalsavan
    Private WithEvents bBarKodSymbol As IfcBarKodSymbol
    Public Shared PrefixCitliv As String = "\\"
    ''' <summary>
    ''' Number of characters stripped after PrefixCitliv matches, so it has to equal that prefix's
    ''' length of two backslashes.
    ''' </summary>
    Private Shared DolzPrefix As Integer = 2
    Public Event ProcitanKodArtikl(ByVal BarKodot As String)
    Public Event ProcitanKodKomint(ByVal BarKodot As String)
    Public Event ProcitanKodSeriskiBrojOd(ByVal BarKodot As String)
    Public Event ProcitanKodSeriskiBrojDo(ByVal BarKodot As String)
    Public Event ProcitanKodProdMest(ByVal BarKodot As String)
    Public Event ProcitanKodObjekt(ByVal BarKodot As String)

    Public Sub New(ByVal VoForma As Form)
        If BarKodBlok Then Exit Sub
        ' At most one wrapper field is created; the MC70, MC50 and MC30 models all share the
        ' Symbol wrapper, and an unmatched device leaves every field Nothing.
        If KojUred = KoiUredi.Unitech Then
            bBarKodUnitech = New IfcBarKod(VoForma)
        ElseIf KojUred = KoiUredi.SymbolMC70 OrElse KojUred = KoiUredi.SymbolMC50 Then
            bBarKodSymbol = New IfcBarKodSymbol(VoForma)
        ElseIf KojUred = KoiUredi.SymbolMC30 Then
            bBarKodSymbol = New IfcBarKodSymbol(VoForma)
        ElseIf KojUred = KoiUredi.Dalsavan Then
            bBarKodDalsavan = New IfcBarKodDalsavan(VoForma)
        End If
    End Sub
    Public Sub AktBarKodCitac(ByVal KojTipNaKod As IfcBarKodUnv.TipNaKod)
        If BarKodBlok Then Exit Sub
        bTipNaKod = KojTipNaKod
        If KojUred = KoiUredi.Unitech Then
            bBarKodUnitech.AktBarKodCitac(KojTipNaKod)
        ElseIf KojUred = KoiUredi.Dalsavan Then
            bBarKodDalsavan.AktBarKodCitac(KojTipNaKod)
        ElseIf KojUred = KoiUredi.SymbolMC70 OrElse KojUred = KoiUredi.SymbolMC50 Then
            bBarKodSymbol.AktBarKodCitac(KojTipNaKod)
        ElseIf KojUred = KoiUredi.SymbolMC30 Then
            bBarKodSymbol.AktBarKodCitac(KojTipNaKod)
        End If
    End Sub
    Public Sub DeAktBarKodCitac(ByVal KojTipNaKod As IfcBarKodUnv.TipNaKod)
        If BarKodBlok Then Exit Sub
        ' Deactivation only happens when the type matches the last activated one, so Akt(Artikl)
        ' followed by DeAkt(Komint) leaves the scanner running.
        If KojTipNaKod = Me.bTipNaKod Then
            If KojUred = KoiUredi.Unitech Then
                bBarKodUnitech.DeAktBarKodCitac()
            ElseIf KojUred = KoiUredi.Dalsavan Then
                bBarKodDalsavan.DeAktBarKodCitac()
            ElseIf KojUred = KoiUredi.SymbolMC70 OrElse KojUred = KoiUredi.SymbolMC50 Then
                bBarKodSymbol.DeAktBarKodCitac()
            ElseIf KojUred = KoiUredi.SymbolMC30 Then
                bBarKodSymbol.DeAktBarKodCitac()
            End If
        End If
    End Sub
    Private Sub bBarKodDalsavan_ProcitanKod(ByVal BarKodot As String) Handles bBarKodDalsavan.ProcitanKod
        CistoProcitanKod(BarKodot)
    End Sub
    Private Sub bBarKodUnitech_ProcitanKod(ByVal BarKodot As String) Handles bBarKodUnitech.ProcitanKod
        CistoProcitanKod(BarKodot)
    End Sub
    Private Sub bBarKodSymbol_ProcitanKod(ByVal BarKodot As String) Handles bBarKodSymbol.ProcitanKod
        CistoProcitanKod(BarKodot)
    End Sub
    ''' <summary>
    ''' Exactly one event is raised per read, chosen by the type stored at the last activation,
    ''' whichever device produced the text.
    ''' </summary>
    Private Sub CistoProcitanKod(ByVal wProcit As String)
        If bTipNaKod = TipNaKod.Artikl Then
            RaiseEvent ProcitanKodArtikl(wProcit)
        ElseIf bTipNaKod = TipNaKod.Komint Then
            RaiseEvent ProcitanKodKomint(wProcit)
        ElseIf bTipNaKod = TipNaKod.SeriskiBrojOd Then
            RaiseEvent ProcitanKodSeriskiBrojOd(wProcit)
        ElseIf bTipNaKod = TipNaKod.SeriskiBrojDo Then
            RaiseEvent ProcitanKodSeriskiBrojDo(wProcit)
        ElseIf bTipNaKod = TipNaKod.ProdMest Then
            RaiseEvent ProcitanKodProdMest(wProcit)
        ElseIf bTipNaKod = TipNaKod.Objekt Then
            RaiseEvent ProcitanKodObjekt(wProcit)
        End If
    End Sub

    ''' <summary>
    ''' Dobieno is always assigned. For example, \\123 gives 123 and True, \\ alone gives an empty
    ''' string and True, and 123 gives an empty string and False.
    ''' </summary>
    Public Shared Function ProveriIscistiBarKodTextBox(ByVal wText As String, ByRef Dobieno As String) As Boolean
        If wText.StartsWith(PrefixCitliv) Then
            If wText = PrefixCitliv Then
                Dobieno = ""
            Else
                Dobieno = wText.Substring(DolzPrefix)
            End If
            Return True
        End If
        Dobieno = ""
        Return False
    End Function

    ''' <summary>
    ''' Only the Symbol wrapper has a release step; on the other devices this does nothing.
    ''' </summary>
    Public Sub ZavrsiBarKodCitac()
        If BarKodBlok Then Exit Sub
        If KojUred = KoiUredi.SymbolMC70 OrElse KojUred = KoiUredi.SymbolMC50 Then
            bBarKodSymbol.ZavrsiBarKodCitac()
        ElseIf KojUred = KoiUredi.SymbolMC30 Then
            bBarKodSymbol.ZavrsiBarKodCitac()
        End If
    End Sub

    ''' <summary>
    ''' Only the Unitech wrapper exposes a beam switch, so on other devices this and
    ''' VkluciZrakSkener do nothing.
    ''' </summary>
    Public Sub IskluciZrakSkener()
        If BarKodBlok Then Exit Sub
        If KojUred = KoiUredi.Unitech Then
            bBarKodUnitech.IskluciZrakSkener()
        End If
    End Sub

    Public Sub VkluciZrakSkener()
        If BarKodBlok Then Exit Sub
        If KojUred = KoiUredi.Unitech Then
            bBarKodUnitech.VkluciZrakSkener()
        End If
    End Sub
End Class
