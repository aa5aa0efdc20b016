' Plain value structure bundling two Int32 codes, a String and a Boolean exception flag.
Option Strict On
Public Structure Greski
    Dim Kod As Int32
    Dim NasKod As Int32
    Dim Poraka As String
    Dim ImaException As Boolean
End Structure
