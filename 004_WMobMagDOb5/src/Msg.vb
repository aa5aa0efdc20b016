' Shows modal yes/no dialogs on the MsgKraj form and turns the user's choice into a Boolean. Each
' method looks up the message text by code through ResNasi.UslDaj and splits it at the first
' period with PodeliPor. The first sentence goes to Poraka and the rest, plus any extra
' information, goes to Poraka2. Button captions come from the resources and the title is always
' "WMOB". Overloads that take no PrifatiEsc pass True, so Esc stays allowed unless a caller
' explicitly forbids it.
Option Strict On
Imports WMobMagDOb5.ResNasi

Public Class Msg
    'MOZE DA SE KORISTAT KONSTANTITE:

    Private Enum OdKojResurs
        Pras
        Por
    End Enum

    ''' <summary>
    ''' Passes True for PrifatiEsc and hands off to the three-argument overload, so the dialog can
    ''' be dismissed with Esc.
    ''' </summary>
    Public Shared Function Pras(ByVal KodPoraka As String, ByVal DefDaNe As DaNe) As Boolean
        Pras = Msg.Pras(KodPoraka, DefDaNe, True)
    End Function
    ''' <summary>
    ''' The result is True only when the form returns DialogResult.Yes. No, Esc or any other close
    ''' gives False.
    ''' </summary>
    Public Shared Function Pras(ByVal KodPoraka As String, ByVal DefDaNe As DaNe, ByVal PrifatiEsc As Boolean) As Boolean
        Dim frmMsgKraj As New MsgKraj(DefDaNe)
        Dim sNaslov As String = "WMOB"
        Dim sPoraka As String = ResNasi.UslDaj(KodPoraka)
        Dim sDA As String = ResNasi.Daj("vo-red")
        Dim sNE As String = ResNasi.Daj("ne")
        Dim poraka1 As String
        Dim poraka2 As String
        ' Only the first period splits the text, and the period stays with the first part. "Save
        ' changes. Data will be lost." becomes "Save changes." and "Data will be lost."
        PodeliPor(sPoraka, poraka1, poraka2, ".")
        With frmMsgKraj
            .Poraka = poraka1
            .Poraka2 = poraka2
            .Naslov = sNaslov
            .DA = sDA
            .NE = sNE
            ' MozeEsc is written only to forbid Esc. When PrifatiEsc is True the form keeps
            ' whatever default it has.
            If PrifatiEsc = False Then
                .MozeEsc = False
            End If
        End With
        Dim Odg As DialogResult
        'ShowDialog i Dialog se prikazuvaat/izvrsuvaat modalno
        Odg = frmMsgKraj.ShowDialog
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here,
        ' after the result has been read.
        frmMsgKraj.Dispose()
        If Odg = DialogResult.Yes Then
            Pras = True
        Else
            Pras = False
        End If
    End Function

    ''' <summary>
    ''' Hands off to the four-argument Pras, not PrasArt, with Esc allowed, so the layout stays
    ''' unchanged.
    ''' </summary>
    Public Shared Function Pras(ByVal KodPoraka As String, ByVal PlusInformacija As String, _
    ByVal DefDaNe As DaNe) As Boolean
        Pras = Msg.Pras(KodPoraka, PlusInformacija, DefDaNe, True)
    End Function
    ''' <summary>
    ''' Builds the same dialog as the four-argument Pras, but it gives the second message area more
    ''' room for longer appended text.
    ''' </summary>
    Public Shared Function PrasArt(ByVal KodPoraka As String, ByVal PlusInformacija As String, _
    ByVal DefDaNe As DaNe, ByVal PrifatiEsc As Boolean) As Boolean
        Dim frmMsgKraj As New MsgKraj(DefDaNe)
        Dim sNaslov As String = "WMOB"
        Dim sPoraka As String = ResNasi.UslDaj(KodPoraka)
        Dim sDA As String = ResNasi.Daj("vo-red")
        Dim sNE As String = ResNasi.Daj("ne")
        Dim poraka1 As String
        Dim poraka2 As String
        PodeliPor(sPoraka, poraka1, poraka2, ".")
        With frmMsgKraj
            .Poraka = poraka1
            ' The extra information is also resolved through UslDaj and joined with a space. If
            ' the message has no second sentence, Poraka2 starts with that space.
            .Poraka2 = poraka2 & " " & ResNasi.UslDaj(PlusInformacija)
            .Naslov = sNaslov
            .DA = sDA
            .NE = sNE
            If PrifatiEsc = False Then
                .MozeEsc = False
            End If
            ' Both buttons move down 80 and lblPoraka2 grows by 70, so the taller second line does
            ' not overlap them.
            With .KopceDA
                .Top += 80
            End With
            With .KopceNE
                .Top += 80
            End With
            With .lblPoraka2
                .Height += 70
            End With
        End With
        Dim Odg As DialogResult
        'ShowDialog i Dialog se prikazuvaat/izvrsuvaat modalno
        Odg = frmMsgKraj.ShowDialog
        frmMsgKraj.Dispose()
        If Odg = DialogResult.Yes Then
            PrasArt = True
        Else
            PrasArt = False
        End If
    End Function


    Public Shared Function Pras(ByVal KodPoraka As String, ByVal PlusInformacija As String, _
    ByVal DefDaNe As DaNe, ByVal PrifatiEsc As Boolean) As Boolean
        Dim frmMsgKraj As New MsgKraj(DefDaNe)
        Dim sNaslov As String = "WMOB"
        Dim sPoraka As String = ResNasi.UslDaj(KodPoraka)
        Dim sDA As String = ResNasi.Daj("vo-red")
        Dim sNE As String = ResNasi.Daj("ne")
        Dim poraka1 As String
        Dim poraka2 As String
        PodeliPor(sPoraka, poraka1, poraka2, ".")
        With frmMsgKraj
            .Poraka = poraka1
            ' Same composition as PrasArt, but with the form's own layout.
            .Poraka2 = poraka2 & " " & ResNasi.UslDaj(PlusInformacija)
            .Naslov = sNaslov
            .DA = sDA
            .NE = sNE
            If PrifatiEsc = False Then
                .MozeEsc = False
            End If
        End With
        Dim Odg As DialogResult
        'ShowDialog i Dialog se prikazuvaat/izvrsuvaat modalno
        Odg = frmMsgKraj.ShowDialog
        frmMsgKraj.Dispose()
        If Odg = DialogResult.Yes Then
            Pras = True
        Else
            Pras = False
        End If
    End Function


    ''' <summary>
    ''' Uses the two-argument MsgKraj constructor with DaNe.Da. Otherwise it builds and returns its
    ''' result the same way as the four-argument Pras.
    ''' </summary>
    Public Shared Function Kazi(ByVal KodPoraka As String, ByVal PlusInformacija As String, ByVal PrifatiEsc As Boolean) As Boolean
        Dim frmMsgKraj As New MsgKraj(DaNe.Da, False)
        Dim sNaslov As String = "WMOB"
        Dim SPorPrv As String
        Dim SPorVtor As String
        Dim sPoraka As String
        ' A failed lookup is ignored. sPoraka then stays Nothing, PodeliPor turns that into two
        ' empty strings, and only the extra information is shown.
        Try
            sPoraka = ResNasi.UslDaj(KodPoraka)
        Catch ex As Exception
        End Try

        Dim sDA As String = ResNasi.Daj("vo-red")
        Dim sNE As String = ResNasi.Daj("ne")
        PodeliPor(sPoraka, SPorPrv, SPorVtor, ".")
        With frmMsgKraj
            .Poraka = SPorPrv
            .Poraka2 = SPorVtor & " " & ResNasi.UslDaj(PlusInformacija)
            .Naslov = sNaslov
            .DA = sDA
            .NE = sNE
            If PrifatiEsc = False Then
                .MozeEsc = False
            End If
        End With
        Dim Odg As DialogResult
        'ShowDialog i Dialog se prikazuvaat/izvrsuvaat modalno
        Odg = frmMsgKraj.ShowDialog
        frmMsgKraj.Dispose()
        If Odg = DialogResult.Yes Then
            Kazi = True
        Else
            Kazi = False
        End If
    End Function

    'PRIV METOD----------------------------------------------------------------
    Private Shared Sub PodeliPor(ByVal Poraka As String, ByRef Poraka1 As String, ByRef Poraka2 As String, ByVal Tocka As String)
        ' Nothing is treated as an empty message, so both outputs become "". Text without Tocka
        ' goes whole into Poraka1 with an empty Poraka2. A period at the very end also leaves
        ' Poraka2 empty after the Trim.
        If Poraka Is Nothing Then Poraka = ""
        Dim PorTemp As Integer = Poraka.IndexOf(Tocka)
        If PorTemp >= 0 Then
            Poraka1 = Poraka.Substring(0, PorTemp + 1)
            Poraka2 = Poraka.Substring(PorTemp + 1).Trim
        Else
            Poraka1 = Poraka
            Poraka2 = ""
        End If
    End Sub
End Class
