' Holds the asterisk and space marker strings; sss satisfies the structure instance-member rule.
Option Strict On
Public Structure MaskaKonst
    Dim sss As Integer

    Public Const OznCepnat As String = "*"
    Public Const OznCist As String = " "

End Structure
