Imports System.Resources
Public Class ResNasi

    Public Shared ImeRes As String
    Public Shared Kultura As String
    Public Shared resTek As ResourceManager

    ''' <summary>
    ''' Sets the resource base name to "wMobMagDob5." + "res" + the trimmed suffix, using "MK" when
    ''' the suffix is blank. For example, " EN " gives "wMobMagDob5.resEN" and culture "EN". It must
    ''' run before ResTekDaj.
    ''' </summary>
    Public Shared Sub PostaviIminja(ByVal Sufiks As String)
        Dim SufiksStart As String = "wMobMagDob5" + "."
        Dim wSufiks As String
        If Sufiks.Trim = "" Then wSufiks = "MK" Else wSufiks = Sufiks.Trim
        ResNasi.ImeRes = SufiksStart + "res" + wSufiks
        ResNasi.Kultura = wSufiks
    End Sub

    Public Shared Function ResTekDaj() As ResourceManager
        resTek = New ResourceManager(ResNasi.ImeRes, GetType(ResNasi).Assembly)
        Return resTek
    End Function
    ''' <summary>
    ''' Looks up the key in the manager created by ResTekDaj. Any exception, including resTek not
    ''' yet being created, returns the key itself.
    ''' </summary>
    Public Shared Function Daj(ByVal wKod As String) As String
        Try
            Return resTek.GetString(wKod)
        Catch ex As Exception
            Return wKod
        End Try
    End Function
    ''' <summary>
    ''' Only keys with the "k-" prefix are looked up. For example, "k-izlez" becomes Daj("izlez");
    ''' any other text is returned unchanged.
    ''' </summary>
    Public Shared Function UslDaj(ByVal wKod As String) As String
        If wKod.StartsWith("k-") Then Return Daj(wKod.Substring(2))
        Return wKod
    End Function
End Class
