''' <summary>
''' Shows a coloured multiline text box as a progress message over the host control passed to the
''' constructor. The constructor picks size, colour and starting text from the level and option.
''' Javi, JaviPecatenjeVoTek and JaviBrisenje add the box to the host's Controls once, tracked by
''' bPrikazano, and bring it to the front. Brisi and BrisiBrisenje remove it and restore the text
''' saved in PrethPoraka, so each show is expected to be followed by a hide.
''' </summary>
Public Class JaviPor
    Inherits System.Windows.Forms.TextBox
    Private bPrikazano As Boolean
    Private bOpasNivo As OpasNivo
    Private bVoForm As System.Windows.Forms.Control
    ''' <summary>
    ''' Holds the text restored on hide. The two message-changing show methods overwrite it with the
    ''' current text, so calling one twice without hiding makes the temporary message the one that
    ''' is restored.
    ''' </summary>
    Private PrethPoraka As String = ""

    Public Sub New(ByVal Nivo As OpasNivo, ByVal VoForm As System.Windows.Forms.Control, ByVal DodOpc As JaviDodOpc)
        MyBase.New()
        bPrikazano = False
        bOpasNivo = Nivo
        bVoForm = VoForm
        Me.TextAlign = HorizontalAlignment.Center
        ' When DaliResize is D the box is 360 by 100, and any other value gives 180 by 50. The
        ' Prekin option raises the height to 120 or 60 respectively.
        If DaliResize = "D" Then
            Size = New System.Drawing.Size(360, 100)
        Else
            Size = New System.Drawing.Size(180, 50)
        End If
        If DodOpc <> JaviDodOpc.Nisto Then
            If DaliResize = "D" Then
                Me.Height = 120
            Else
                Me.Height = 60
            End If

        End If

        Me.Multiline = True
        Me.Font = New Font("Arial", 10, FontStyle.Regular)
        Me.Location = New System.Drawing.Point(25, 50)
        ' Opasno, AzurLokalnaBaza and AzurNaServer share the same light red. Pecatenje has no
        ' branch of its own and falls to the final Else, which, like Pregled, uses light green and
        ' honours Prekin.
        If bOpasNivo = OpasNivo.Opasno Then
            Me.BackColor = System.Drawing.Color.FromArgb(CType(247, Byte), CType(214, Byte), CType(214, Byte))
            Me.ForeColor = System.Drawing.Color.Black
            Me.Text = vbCrLf & " " & ResNasi.Daj("obr-vo-tek") & "... " & vbCrLf
        ElseIf bOpasNivo = OpasNivo.Azuriranje Then
            Me.BackColor = System.Drawing.Color.FromArgb(CType(214, Byte), CType(214, Byte), CType(231, Byte))
            Me.ForeColor = System.Drawing.Color.Black
            Me.Text = vbCrLf & " " & ResNasi.Daj("azur-vo-tek") & "... " & vbCrLf
        ElseIf bOpasNivo = OpasNivo.AzurLokalnaBaza Then
            Me.BackColor = System.Drawing.Color.FromArgb(CType(247, Byte), CType(214, Byte), CType(214, Byte))
            Me.ForeColor = System.Drawing.Color.Black
            Me.Text = vbCrLf & " " & ResNasi.Daj("azur-lok-baza") & "... " & vbCrLf
        ElseIf bOpasNivo = OpasNivo.AzurNaServer Then
            Me.BackColor = System.Drawing.Color.FromArgb(CType(247, Byte), CType(214, Byte), CType(214, Byte))
            Me.ForeColor = System.Drawing.Color.Black
            Me.Text = vbCrLf & " " & ResNasi.Daj("azur-na-server") & "... " & vbCrLf
        ElseIf bOpasNivo = OpasNivo.Pregled Then
            Me.BackColor = System.Drawing.Color.FromArgb(CType(204, Byte), CType(232, Byte), CType(214, Byte))
            Me.ForeColor = System.Drawing.Color.Black
            Me.Text = vbCrLf & " " & ResNasi.Daj("podgotovka") & "... " & vbCrLf
            If DodOpc = JaviDodOpc.Prekin Then
                Me.Text = Me.Text & vbCrLf & " " & ResNasi.Daj("end-za-prekin") & " " & vbCrLf
            End If
        ElseIf bOpasNivo = OpasNivo.Prevz Then
            Me.BackColor = System.Drawing.Color.Pink
            Me.ForeColor = System.Drawing.Color.Black
            Me.Text = vbCrLf & " " & ResNasi.Daj("prevz-vo-tek") & "... " & vbCrLf
        Else
            Me.BackColor = System.Drawing.Color.FromArgb(CType(204, Byte), CType(232, Byte), CType(214, Byte))
            Me.ForeColor = System.Drawing.Color.Black
            Me.Text = vbCrLf & " " & ResNasi.Daj("pec-vo-tek") & "... " & vbCrLf
            If DodOpc = JaviDodOpc.Prekin Then
                Me.Text = Me.Text & vbCrLf & " " & ResNasi.Daj("end-za-prekin") & " " & vbCrLf
            End If
        End If
        ' Saving the starting text lets Brisi show the level's message again on the next Javi.
        PrethPoraka = Me.Text
    End Sub

    Public Sub JaviPecatenjeVoTek()
        PrethPoraka = Me.Text
        Me.Text = vbCrLf & " " & ResNasi.Daj("pec-vo-tek") & "... " & vbCrLf
        If Not bPrikazano Then
            ' The flag keeps the box from being added to the host twice.
            bVoForm.Controls.Add(Me)
        End If
        bPrikazano = True
        Me.BringToFront()
    End Sub
    Public Sub JaviBrisenje()
        PrethPoraka = Me.Text
        Me.Text = vbCrLf & " " & ResNasi.Daj("brs-vo-tek") & "... " & vbCrLf
        If Not bPrikazano Then
            bVoForm.Controls.Add(Me)
        End If
        bPrikazano = True
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' Behaves like Brisi and is paired with JaviBrisenje.
    ''' </summary>
    Public Sub BrisiBrisenje()
        If bPrikazano Then
            bVoForm.Controls.Remove(Me)
        End If
        Me.Text = PrethPoraka
        bPrikazano = False
    End Sub

    Public Sub Javi()
        If Not bPrikazano Then
            bVoForm.Controls.Add(Me)
        End If
        bPrikazano = True
        Me.BringToFront()
    End Sub

    Public Sub Brisi()
        If bPrikazano Then
            bVoForm.Controls.Remove(Me)
        End If
        bPrikazano = False
        Me.Text = PrethPoraka
    End Sub

    Public Enum JaviDodOpc
        Nisto
        Prekin
    End Enum
    Public Enum OpasNivo
        Opasno
        Azuriranje
        Pregled
        Pecatenje
        Prevz
        AzurLokalnaBaza
        AzurNaServer
    End Enum
End Class
