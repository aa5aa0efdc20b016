' Loads localized strings from an embedded resource set whose name is built from a culture suffix.
' PostaviIminja must run first to set ImeRes, and then ResTekDaj creates the shared
' ResourceManager that Daj and UslDaj read from. Daj falls back to returning the key itself when
' the lookup throws.
Imports System
Imports System.Resources
Imports System.Reflection

Public Class ResNasi

    Public Sub New()
        MyBase.New()
    End Sub

    Public Shared ImeRes As String
    Public Shared Kultura As String
    Public Shared resTek As System.Resources.ResourceManager

    Public Shared Sub PostaviIminja(ByVal Sufiks As String)
        Dim Prefiks As String = "wMobMagDob."
        Dim sSufiks As String
        ' A blank or whitespace-only suffix defaults to "MK". For example, " " gives ImeRes
        ' "wMobMagDob.resMK".
        If Sufiks.Trim = "" Then
            sSufiks = "MK"
        Else
            sSufiks = Sufiks.Trim
        End If
        ImeRes = Prefiks & "res" & sSufiks
        Kultura = sSufiks
    End Sub

    Public Shared Function ResTekDaj() As ResourceManager
        resTek = New ResourceManager(ImeRes, GetType(WMobMagDOb.ResNasi).Assembly)
        Return resTek
    End Function

    Public Shared Function Daj(ByVal wKod As String) As String
        Try
            Return resTek.GetString(wKod)
        Catch x As System.Exception
            Return wKod
        End Try
    End Function

    Public Shared Function UslDaj(ByVal wKod As String) As String
        ' Only texts with the "k-" prefix are looked up. For example, "k-izlez" becomes
        ' Daj("izlez"), and any other text is returned unchanged.
        If wKod.StartsWith("k-") Then
            Return Daj(wKod.Substring(2))
        Else
            Return wKod
        End If
    End Function
End Class
