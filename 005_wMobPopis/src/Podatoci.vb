' Two value structures. LPopis carries one item line: Decimal quantities and prices, string codes
' and an Int32 row number. ZaglPopis carries two Integer keys and a Date.
Option Strict On
Public Structure LPopis
    Dim Sifra_Art As String
    Dim Kolicina As Decimal
    Dim ImeArt As String
    Dim KolZaliha As Decimal
    Dim Cena As Decimal
    Dim DanCena As String
    Dim Posn As Decimal
    Dim Sifra_Tar As String
    Dim EdMera As String
    Dim KontrSer As String
    Dim RokKontrDali As String
    Dim Rbr As Int32
End Structure

Public Structure ZaglPopis
    Dim Sifra_OE As Integer
    Dim Datum As Date
    Dim IdPopis As Integer
End Structure
