' Declares shared enumerations with explicit numeric values, plus structures whose constant
' strings are the useful part. Each structure also has one instance field, but only its Const
' members can be used without an instance. No logic runs here. Any code that stores or compares
' these numbers depends on the values staying as written.
Option Strict On
Option Explicit On

Public Enum PodigniOpcii
    PostoiNepostoi = 0
    Postoecki = 1
    Nepostoecki = 2
End Enum

Public Enum SostDataObj
    Nedefiniran = 0
    DefiniranNov = 1
    DefiniranOdBaza = 2
End Enum

Public Enum KupuvacDobavuvac
    Kupuvac = 0
    Dobavuvac = 1
    IKupIDob = 2
End Enum
Public Enum RastiOpagja
    Rastecki = 0
    Opagjacki = 1
End Enum
Public Enum TipoviEkrani
    Maska = 0
    Podg = 1
    Obr = 2
End Enum

Public Enum DviziNasoka
    Napred = 0
    Nazad = 1
    NapredEdnakvo = 2
    NazadEdnakvo = 3
    Ednakvo = 4
End Enum

Public Enum Kombin
    NasAND = 0
    NasOR = 1
End Enum

Public Enum ZaKolku
    ZaSite = 0
    ZaEden = 1
End Enum

Public Enum KojDokument
    Fakturi = 0
    Uplati = 1
End Enum

Public Enum PlatNeplat
    Site = 0
    Plateni = 1
    Neplateni = 2
End Enum
Public Enum DaNe
    Da = 0
    Ne = 1
End Enum

Public Structure Greski
    Public Kod As Integer
    Public NasKod As Integer
    Public Poraka As String
    Public ImaException As Boolean
End Structure

''' <summary>
''' The string constants parallel four of the DviziNasoka members. NazadEdnakvo has no string
''' counterpart here.
''' </summary>
Public Structure DviziBaza
    Public iDB As Short
    Public Const Napred As String = "Sleden"
    Public Const Nazad As String = "Prethoden"
    Public Const Ednakvo As String = "Tocen"
    Public Const NapredEdnakvo As String = "SledenEdnakov"
End Structure

Public Structure ImeTabela
    Public iIT As Short
    Public Const KatArt As String = "KatArt"
End Structure

Public Structure MaskaKonst
    Public sss As Integer
    Public Const OznCepnat As String = "*"
    Public Const OznCist As String = " "
End Structure
