' Label that adds itself to the given OpstPanel at the given position and width, keeping its
' default height, with its text run through ResNasi.UslDaj.
Imports System
Imports System.Drawing
Imports System.Windows.Forms

Public Class OpstLbl
    Inherits Label

    Private bVoPanel As OpstPanel


    Public Sub New(ByVal VoContain As OpstPanel, ByVal xKoor As Int32, ByVal yKoor As Int32, ByVal Sirina As Int32, ByVal TextLblPole As String)
        bVoPanel = VoContain

        Dim xK As Int32 = 2
        ' A negative x falls back to 2 pixels.
        If xKoor >= 0 Then xK = xKoor

        VoContain.Controls.Add(Me)
        Me.Location = New Point(xK, yKoor)
        Me.Size = New Size(Sirina, Me.Size.Height)
        Me.Text = ResNasi.UslDaj(TextLblPole)
    End Sub

End Class
