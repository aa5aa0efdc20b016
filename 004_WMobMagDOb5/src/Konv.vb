''' <summary>
''' Conversions used all over the app. Values from the database or from text boxes come in as
''' Object or String; Nothing, DBNull and text that is no number give "", 0 or an empty date.
''' </summary>
Public Class Konv
    Public Shared Function ObjVoStr(ByVal Vr As Object) As String
        If Vr Is Nothing OrElse IsDBNull(Vr) Then Return ""
        Return Vr.ToString
    End Function

    Public Shared Function ObjVoInt(ByVal Vr As Object) As Integer
        Return CInt(ObjVoDec(Vr))
    End Function

    Public Shared Function ObjVoDec(ByVal Vr As Object) As Decimal
        If Vr Is Nothing OrElse IsDBNull(Vr) Then Return 0
        If TypeOf Vr Is String Then Return TxtVoDec(CStr(Vr))
        Return Convert.ToDecimal(Vr)
    End Function

    Public Shared Function ObjVoSingle(ByVal Vr As Object) As Single
        Return CSng(ObjVoDec(Vr))
    End Function

    Public Shared Function ObjVoDate(ByVal Vr As Object) As Date
        If Vr Is Nothing OrElse IsDBNull(Vr) Then Return Nothing
        If TypeOf Vr Is String Then
            Dim d As Date
            If Date.TryParse(CStr(Vr), d) Then Return d
            Return Nothing
        End If
        Return Convert.ToDateTime(Vr)
    End Function

    Public Shared Function TxtVoInt(ByVal Tekst As String) As Integer
        Return CInt(TxtVoDec(Tekst))
    End Function

    Public Shared Function TxtVoInt16(ByVal Tekst As String) As Int16
        Return CShort(TxtVoDec(Tekst))
    End Function

    Public Shared Function TxtVoDec(ByVal Tekst As String) As Decimal
        Dim d As Decimal
        If Tekst Is Nothing Then Return 0
        If Decimal.TryParse(Tekst.Trim, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, d) Then Return d
        Return 0
    End Function

    ''' <summary>
    ''' Date and time as text for SQL, both local and on the server: "yyyy-MM-dd HH:mm:ss".
    ''' </summary>
    Public Shared Function VoSqlDat(ByVal Datum As Date) As String
        Return Datum.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
    End Function
End Class
