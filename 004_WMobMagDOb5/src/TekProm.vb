Public Module TekProm
#Region "DecimalaZapirka"
    Public sDecCh As String
#End Region

#Region "WMob"
    Public fontTek As String = "MAC C Swiss"      'mora da ima font vo tekot bidenfi no i so nego kje definirame da nema probeli
    Public fontTekLat As String = "Tahoma"
    Public fontTekNum As String = "Tahoma"
    Public fontGol As Single = 9
    Public KonfigDataSet As New DataSet

    Public LabelaMnozitel As Decimal = 1

    Public Enum TipoviMaski
        Gusta = 0
        Mala = 1
    End Enum

#End Region

    ''' <summary>
    ''' Empty input and anything not starting with a digit count as by name. Only a leading digit
    ''' returns False.
    ''' </summary>
    Public Function DaliPoIme(ByVal sPole As String) As Boolean 'prazno go ignoriram
        If sPole = "" Then
            Return True
        Else
            If Char.IsDigit(sPole(0)) Then Return False Else Return True
        End If
    End Function

    Public Delegate Sub PovikAktRutina()

    ''' <summary>
    ''' Keeps digits up to the first "+" or ".", skips other characters, then left-pads with zeros.
    ''' "12a34+5" with iDolz 6 gives "001234". Longer results are not cut, and empty input gives all
    ''' zeros.
    ''' </summary>
    Public Function SrediSifra(ByVal sBaraj As String, ByVal iDolz As Integer) As String
        Dim ch As Char
        Dim sVred As String = ""

        For i As Integer = 0 To sBaraj.Length - 1
            ch = sBaraj(i)
            If ch >= "0" AndAlso ch <= "9" Then
                sVred &= ch
            ElseIf ch = "+" OrElse ch = "." Then 'probaj dali mozam sifra+bro+cena.  ili  nesto+sifra+bro
                Exit For
            End If
        Next
        sBaraj = sVred.PadLeft(iDolz, "0")
        Return sBaraj
    End Function
End Module
