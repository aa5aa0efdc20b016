''' <summary>
''' Label that places itself on the given panel at the given position and width, with its caption
''' taken through ResNasi.UslDaj.
''' </summary>
Public Class OpstLbl
    Inherits System.Windows.Forms.Label
    Private bVoPanel As OpstPanel

    Public Sub New(ByVal VoContain As OpstPanel, ByVal xKoor As Integer, ByVal yKoor As Integer, ByVal Sirina As Integer, ByVal TextLblPole As String)
        MyBase.New()
        bVoPanel = VoContain
        Dim nxKoor As Integer = 2
        ' A negative x falls back to 2.
        If xKoor >= 0 Then nxKoor = xKoor

        VoContain.Controls.Add(Me)

        Me.Location = New Point(nxKoor, yKoor)
        Me.Size = New Size(Sirina, Me.Size.Height)

        Me.Text = ResNasi.UslDaj(TextLblPole)
    End Sub


End Class
