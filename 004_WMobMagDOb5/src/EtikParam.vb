''' <summary>
''' Turns one named label setting, given as text, into a typed field of the EtikParamStru layout
''' structure. NapolniParamPoVrednost matches the key and converts the value with one of three
''' helpers: VoInt for coordinates and sizes, VoStr for trimmed text, and DN_Vo_Boolean for yes/no
''' flags. The structure is passed ByRef, so a caller fills one instance by calling the method once
''' per key/value pair. Each call changes at most one field, and a later call for the same key
''' overwrites the earlier value.
''' </summary>
Public Class EtikParam

    ''' <summary>
    ''' The key is trimmed and upper-cased before matching, so " sifra_art_x " selects the same Case
    ''' as "SIFRA_ART_X". A blank key returns at once. A key that matches no Case falls through the
    ''' Select without touching Param, so every field keeps its previous value.
    ''' </summary>
    Public Shared Sub NapolniParamPoVrednost(ByVal sParam As String, ByVal vrednost As String, ByRef Param As EtikParamStru)
        sParam = sParam.Trim
        If sParam = "" Then Exit Sub
        sParam = sParam.ToUpper
        'TIP	ETIK_SIRINA	ETIK_VISINA
        '        SIFRA_ART_VIDLIVA
        '        SIFRA_ART_X
        '        SIFRA_ART_Y
        '        SIFRA_ART_FONT_NAME
        'SIFRA_ART_FONT_SIZE
        '        SIFRA_ART_FONT_BOLD
        '        SIFRA_ART_FONT_ITALIC
        '        SIFRA_ART_FONT_UNDERLINED
        '        SIFRA_ART_ALIGNMENT
        '        SIFRA_ART_LINEALIGNMENT
        '        SIFRA_ART_RAMKA
        '        SIFRA_ART_PARAM
        '        IMEART_X
        '        IMEART_Y
        '        IMEART_SIRINA
        '        IMEART_VISINA
        '        IMEART_ALIGNMENT
        '        IMEART_LINEALIGNMENT
        '        IMEART_RAMKA
        '        IMEART_FONT_NAME
        'IMEART_FONT_SIZE
        '        IMEART_FONT_BOLD
        '        IMEART_FONT_ITALIC
        '        IMEART_FONT_UNDERLINED
        '        IMEART_KIRILICA
        '        IMEART_FONT_LATIN
        '        BARKOD_TIP
        '        BARKOD_POZICIJA
        '        BARKOD_VISINA
        '        BARKOD_X
        '        BARKOD_Y
        '        BARKOD_PARAM
        '        BARKOD_TEXT_PARAM
        '        CENA_X
        '        CENA_Y
        '        CENA_PARAM
        '        CENA_PARI_PARAM
        '        VALUTA_X
        '        VALUTA_Y
        '        VALUTA_SIRINA
        '        VALUTA_VISINA
        'VALUTA_FONT_SIZE
        '        VALUTA_KIRILICA
        '        VALUTA_OPIS
        Select Case sParam
            ' TIP is the only field copied as given; it does not go through VoStr, so surrounding
            ' spaces are kept.
            Case "TIP" : Param.Tip = vrednost
            Case "ETIK_SIRINA" : Param.Etik_Sirina = VoInt(vrednost)
            Case "ETIK_VISINA" : Param.Etik_Visina = VoInt(vrednost)
            ' Flag fields go through DN_Vo_Boolean, so only "D" turns them on. Any other text,
            ' including an empty cell, sets a flag that was set earlier back to False.
            Case "SIFRA_ART_VIDLIVA" : Param.Sifra_Art_Vidliva = DN_Vo_Boolean(vrednost)
            Case "SIFRA_ART_X" : Param.Sifra_Art_X = VoInt(vrednost)
            Case "SIFRA_ART_Y" : Param.Sifra_Art_Y = VoInt(vrednost)
            Case "SIFRA_ART_FONT_NAME" : Param.Sifra_Art_Font_Name = VoStr(vrednost)
            Case "SIFRA_ART_FONT_SIZE" : Param.Sifra_Art_Font_Size = VoInt(vrednost)
            Case "SIFRA_ART_FONT_BOLD" : Param.Sifra_Art_Font_Bold = DN_Vo_Boolean(vrednost)
            Case "SIFRA_ART_FONT_ITALIC" : Param.Sifra_Art_Font_Italic = DN_Vo_Boolean(vrednost)
            Case "SIFRA_ART_FONT_UNDERLINED" : Param.Sifra_Art_Font_Underlined = DN_Vo_Boolean(vrednost)
            Case "SIFRA_ART_ALIGNMENT" : Param.Sifra_Art_Alignment = VoStr(vrednost)
            Case "SIFRA_ART_LINEALIGNMENT" : Param.Sifra_Art_LineAlignment = VoStr(vrednost)
            Case "SIFRA_ART_RAMKA" : Param.Sifra_Art_Ramka = DN_Vo_Boolean(vrednost)
            Case "SIFRA_ART_PARAM" : Param.Sifra_Art_Param = VoStr(vrednost)
            Case "IMEART_X" : Param.ImeArt_X = VoInt(vrednost)
            Case "IMEART_Y" : Param.ImeArt_Y = VoInt(vrednost)
            Case "IMEART_SIRINA" : Param.ImeArt_Sirina = VoInt(vrednost)
            Case "IMEART_VISINA" : Param.ImeArt_Visina = VoInt(vrednost)
            Case "IMEART_ALIGNMENT" : Param.ImeArt_Alignment = VoStr(vrednost)
            Case "IMEART_LINEALIGNMENT" : Param.ImeArt_LineAlignment = VoStr(vrednost)
            Case "IMEART_RAMKA" : Param.ImeArt_Ramka = DN_Vo_Boolean(vrednost)
            Case "IMEART_FONT_NAME" : Param.ImeArt_Font_Name = VoStr(vrednost)
            Case "IMEART_FONT_SIZE" : Param.ImeArt_Font_Size = VoInt(vrednost)
            Case "IMEART_FONT_BOLD" : Param.ImeArt_Font_Bold = DN_Vo_Boolean(vrednost)
            Case "IMEART_FONT_ITALIC" : Param.ImeArt_Font_Italic = DN_Vo_Boolean(vrednost)
            Case "IMEART_FONT_UNDERLINED" : Param.ImeArt_Font_Underlined = DN_Vo_Boolean(vrednost)
            Case "IMEART_KIRILICA" : Param.ImeArt_Kirilica = DN_Vo_Boolean(vrednost)
            Case "IMEART_FONT_LATIN" : Param.ImeArt_Font_Latin = VoStr(vrednost)
            Case "BARKOD_TIP" : Param.BarKod_Tip = VoStr(vrednost)
            Case "BARKOD_POZICIJA" : Param.BarKod_Pozicija = VoStr(vrednost)
            Case "BARKOD_VISINA" : Param.BarKod_Visina = VoInt(vrednost)
            Case "BARKOD_X" : Param.BarKod_X = VoInt(vrednost)
            Case "BARKOD_Y" : Param.BarKod_Y = VoInt(vrednost)
            Case "BARKOD_PARAM" : Param.BarKod_Param = VoStr(vrednost)
            Case "BARKOD_TEXT_PARAM" : Param.BarKod_Text_Param = VoStr(vrednost)
            Case "CENA_X" : Param.Cena_X = VoInt(vrednost)
            Case "CENA_Y" : Param.Cena_Y = VoInt(vrednost)
            Case "CENA_PARAM" : Param.Cena_Param = VoStr(vrednost)
            Case "CENA_PARI_PARAM" : Param.Cena_Pari_Param = VoStr(vrednost)
            Case "VALUTA_X" : Param.Valuta_X = VoInt(vrednost)
            Case "VALUTA_Y" : Param.Valuta_Y = VoInt(vrednost)
            Case "VALUTA_SIRINA" : Param.Valuta_Sirina = VoInt(vrednost)
            Case "VALUTA_VISINA" : Param.Valuta_Visina = VoInt(vrednost)
            Case "VALUTA_FONT_SIZE" : Param.Valuta_Font_Size = VoInt(vrednost)
            Case "VALUTA_KIRILICA" : Param.Valuta_Kirilica = DN_Vo_Boolean(vrednost)
            Case "VALUTA_OPIS" : Param.Valuta_Opis = VoStr(vrednost)

        End Select

    End Sub
    ''' <summary>
    ''' Only the exact upper-case "D" after trimming gives True; "d", "DA", "N" and "" all give
    ''' False. Trim is called on the argument directly, so it must not be Nothing.
    ''' </summary>
    Private Shared Function DN_Vo_Boolean(ByVal DaNe As String) As Boolean
        DaNe = DaNe.Trim
        If DaNe = "D" Then
            DN_Vo_Boolean = True
        Else
            DN_Vo_Boolean = False
        End If
    End Function

    ''' <summary>
    ''' Integer conversion is delegated to Konv.ObjVoInt; what comes back for empty or non-numeric
    ''' text is decided there.
    ''' </summary>
    Private Shared Function VoInt(ByVal Sto As Object) As Integer
        VoInt = Konv.ObjVoInt(Sto)
    End Function
    ''' <summary>
    ''' Same as VoInt but yields text, trimming whatever Konv.ObjVoStr returns, so padded font names
    ''' or parameters are stored without outer spaces.
    ''' </summary>
    Private Shared Function VoStr(ByVal Sto As Object) As String
        VoStr = Konv.ObjVoStr(Sto).Trim
    End Function
    ''' <summary>
    ''' Holds one complete label layout. Fields whose key is never supplied keep the Visual Basic
    ''' defaults: 0 for Integer, False for Boolean and Nothing for String. The printing code reads
    ''' them without checking whether they were ever set.
    ''' </summary>
    Public Structure EtikParamStru
        Public Tip As String
        Public Etik_Sirina As Integer
        Public Etik_Visina As Integer
        Public Sifra_Art_Vidliva As Boolean
        Public Sifra_Art_X As Integer
        Public Sifra_Art_Y As Integer
        Public Sifra_Art_Font_Name As String
        Public Sifra_Art_Font_Size As Integer
        Public Sifra_Art_Font_Bold As Boolean
        Public Sifra_Art_Font_Italic As Boolean
        Public Sifra_Art_Font_Underlined As Boolean
        Public Sifra_Art_Alignment As String
        Public Sifra_Art_LineAlignment As String
        Public Sifra_Art_Ramka As Boolean
        Public Sifra_Art_Param As String
        Public ImeArt_X As Integer
        Public ImeArt_Y As Integer
        Public ImeArt_Sirina As Integer
        Public ImeArt_Visina As Integer
        Public ImeArt_Alignment As String
        Public ImeArt_LineAlignment As String
        Public ImeArt_Ramka As Boolean
        Public ImeArt_Font_Name As String
        Public ImeArt_Font_Size As Integer
        Public ImeArt_Font_Bold As Boolean
        Public ImeArt_Font_Italic As Boolean
        Public ImeArt_Font_Underlined As Boolean
        Public ImeArt_Kirilica As Boolean
        Public ImeArt_Font_Latin As String

        ''' <summary>
        ''' In the BarKod, Cena and Valuta groups, Etiketi.PecEtikFlex sends the X and Y values as
        ''' the printer coordinates of the matching element.
        ''' </summary>
        Public BarKod_Tip As String
        Public BarKod_Pozicija As String
        Public BarKod_Visina As Integer
        Public BarKod_X As Integer
        Public BarKod_Y As Integer
        Public BarKod_Param As String
        Public BarKod_Text_Param As String
        Public Cena_X As Integer
        Public Cena_Y As Integer
        Public Cena_Param As String
        Public Cena_Pari_Param As String
        Public Valuta_X As Integer
        Public Valuta_Y As Integer
        Public Valuta_Sirina As Integer
        Public Valuta_Visina As Integer
        Public Valuta_Font_Size As Integer
        Public Valuta_Kirilica As Boolean
        Public Valuta_Opis As String
    End Structure

End Class
