''' <summary>
''' Eleven enumerations with default numbering, so each member's value is its zero-based position.
''' DviziNasoka repeats the direction names DviziBaza keeps as strings. It also adds NazadEdnakvo,
''' which has no string constant there.
''' </summary>
Public Enum DaNe
    Da
    Ne
End Enum

Public Enum TipoviEkrani
    Maska
    Podg
    Obr
End Enum

Public Enum KojDokument
    Fakturi
    Uplati
End Enum

Public Enum KupuvacDobavuvac
    Kupuvac
    Dobavuvac
    IKupIDob
End Enum

Public Enum Kombin
    NasAND
    NasOR
End Enum


Public Enum DviziNasoka
    Napred
    Nazad
    NapredEdnakvo
    NazadEdnakvo
    Ednakvo
End Enum
Public Enum SostDataObj
    Nedefiniran
    DefiniranNov
    DefiniranOdBaza
End Enum
Public Enum ZaKolku
    ZaSite
    ZaEden
End Enum
Public Enum RastiOpagja
    Rastecki
    Opagjacki
End Enum
Public Enum PlatNeplat
    Site
    Plateni
    Neplateni
End Enum
Public Enum PodigniOpcii
    PostoiNepostoi
    Postoecki
    Nepostoecki
End Enum
