' Shows yes/no prompts in a MsgKraj dialog and returns True only when the dialog closes with Yes.
' The message code is resolved through ResNasi.UslDaj and split at its first period into two label
' lines. The button captions come from the "vo-red" and "ne" resources. The overloads differ in
' three ways: the default button, whether Esc handling stays enabled, and extra text appended to
' the second line. Kazi always defaults to the first button and leaves the No button off the form.
Option Strict Off

Public Class Msg

    Private Enum OdKojResurs
        Pras
        Por
    End Enum

    Public Shared Function Pras(ByVal KodPoraka As String, ByVal DefDaNe As DaNe) As Boolean

        ' Keeps PrifatiEsc at True, so MozeEsc stays at the dialog's default.
        Return Pras(KodPoraka, DefDaNe, True)
    End Function

    Public Shared Function Pras(ByVal KodPoraka As String, ByVal DefDaNe As DaNe, ByVal PrifatiEsc As Boolean) As Boolean
        Dim msgK As MsgKraj
        Dim Naslov As String, DA As String, NE As String, Rez As DialogResult

        ' The default button passed here receives focus when the dialog is first activated.
        msgK = New MsgKraj(DefDaNe)
        Naslov = "WMOB"

        'poraki:
        Dim Okracena As String = ResNasi.UslDaj(KodPoraka)

        'od okracenata da ja poslozam porakata vo red 1 i vo red 2
        DA = ResNasi.Daj("vo-red")
        NE = ResNasi.Daj("ne")

        'zapolni gi praznite mesta vo Msg; 
        Dim Poraka As String, Poraka2 As String, lInt As Boolean
        ' Example: "Save changes. Continue?" gives Poraka "Save changes." and Poraka2 "Continue?".
        PodeliPor(Okracena, Poraka, Poraka2, ".")

        With msgK
            .Poraka = Poraka
            .Poraka2 = Poraka2
            .Naslov = Naslov
            .DA = DA
            .NE = NE
            ' MozeEsc is only ever switched off here; when PrifatiEsc is True the dialog keeps its
            ' own default.
            If Not PrifatiEsc Then .MozeEsc = False
        End With

        Rez = msgK.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is released here
        ' after its result has been read.
        msgK.Dispose()

        ' Any result other than Yes gives False, including No and any other way of closing the
        ' dialog.
        If Rez = System.Windows.Forms.DialogResult.Yes Then
            lInt = True
        Else
            lInt = False
        End If
        Return lInt
    End Function

    Public Shared Function Pras(ByVal KodPoraka As String, ByVal PlusInformacija As String, ByVal DefDaNe As DaNe) As Boolean
        Return Pras(KodPoraka, PlusInformacija, DefDaNe, True)
    End Function


    Public Shared Function Pras(ByVal KodPoraka As String, ByVal PlusInformacija As String, ByVal DefDaNe As DaNe, ByVal PrifatiEsc As Boolean) As Boolean
        Dim msgK As MsgKraj
        Dim Naslov As String, DA As String, NE As String, Rez As DialogResult

        msgK = New MsgKraj(DefDaNe)
        Naslov = "WMOB"

        'poraki:
        Dim Okracena As String = ResNasi.UslDaj(KodPoraka)

        'od okracenata da ja poslozam porakata vo red 1 i vo red 2
        DA = ResNasi.Daj("vo-red")
        NE = ResNasi.Daj("ne")

        'zapolni gi praznite mesta vo Msg; 
        Dim Poraka As String, Poraka2 As String, lInt As Boolean
        PodeliPor(Okracena, Poraka, Poraka2, ".")

        With msgK
            .Poraka = Poraka
            ' The extra text is added after a space even when Poraka2 is empty. With no period in
            ' the message, the second line becomes " " plus the extra text.
            .Poraka2 = Poraka2 & " " & PlusInformacija
            .Naslov = Naslov
            .DA = DA
            .NE = NE
            If Not PrifatiEsc Then .MozeEsc = False
        End With

        Rez = msgK.ShowDialog()
        msgK.Dispose()

        If Rez = System.Windows.Forms.DialogResult.Yes Then
            lInt = True
        Else
            lInt = False
        End If
        Return lInt
    End Function

    Public Shared Function Kazi(ByVal KodPoraka As String, ByVal PlusInformacija As String, ByVal PrifatiEsc As Boolean) As Boolean
        Dim msgK As MsgKraj
        Dim Naslov As String, DA As String, NE As String, Rez As DialogResult

        ' False keeps the No button off the form, so the prompt normally ends through the Yes
        ' button, and the default stays on it.
        msgK = New MsgKraj(DaNe.Da, False)
        Naslov = "WMOB"

        'poraki:
        Dim Okracena As String = ResNasi.UslDaj(KodPoraka)

        'od okracenata da ja poslozam porakata vo red 1 i vo red 2
        DA = ResNasi.Daj("vo-red")
        NE = ResNasi.Daj("ne")

        'zapolni gi praznite mesta vo Msg; 
        Dim Poraka As String, Poraka2 As String, lInt As Boolean
        PodeliPor(Okracena, Poraka, Poraka2, ".")

        With msgK
            .Poraka = Poraka
            ' Uses the same appending as the four-argument Pras, so the extra information always
            ' goes on the second line.
            .Poraka2 = Poraka2 & " " & PlusInformacija
            .Naslov = Naslov
            .DA = DA
            .NE = NE
            If Not PrifatiEsc Then .MozeEsc = False
        End With

        Rez = msgK.ShowDialog()
        msgK.Dispose()

        If Rez = System.Windows.Forms.DialogResult.Yes Then
            lInt = True
        Else
            lInt = False
        End If
        Return lInt

    End Function


    Private Shared Sub PodeliPor(ByVal Poraka As String, ByRef Poraka1 As String, ByRef Poraka2 As String, ByVal Tocka As String)
        Dim IndNaTocka As Integer

        ' Only the first occurrence of Tocka splits the message; any later periods stay in the
        ' second part.
        IndNaTocka = Poraka.IndexOf(Tocka)

        If IndNaTocka >= 0 Then
            Poraka1 = Poraka.Substring(0, IndNaTocka + 1)
            Poraka2 = Poraka.Substring(IndNaTocka + 1).Trim
        Else
            Poraka1 = Poraka
            Poraka2 = ""
        End If

    End Sub

End Class
