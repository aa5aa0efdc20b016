''' <summary>
''' Check box that adds itself to a panel with an initial checked state and places a caption label,
''' with text from ResNasi.UslDaj, between xKoorLblPole and itself.
''' </summary>
Public Class OpstCheckBox
    Inherits System.Windows.Forms.CheckBox

    Private lblPole As System.Windows.Forms.Label

    Protected bVoPanel As OpstPanel

    Public Sub New(ByVal VoContain As OpstPanel, ByVal xKoor As Integer, ByVal yKoor As Integer, ByVal TextLblPole As String, ByVal xKoorLblPole As Integer, ByVal DefCheckiran As Boolean)
        MyBase.New()
        bVoPanel = VoContain

        VoContain.Controls.Add(Me)
        Me.Location = New Point(xKoor, yKoor)
        Me.Checked = DefCheckiran

        Dim VzadVoLabela As Integer = xKoorLblPole
        Me.lblPole = New System.Windows.Forms.Label
        VoContain.Controls.Add(lblPole)
        lblPole.Location = New Point(VzadVoLabela, yKoor)
        ' E.g. xKoorLblPole 2 and xKoor 80 give width 73; height is the box height times
        ' TekProm.LabelaMnozitel.
        lblPole.Size = New Size(xKoor - VzadVoLabela - 5, System.Convert.ToInt32(Me.Size.Height * TekProm.LabelaMnozitel))

        lblPole.Text = ResNasi.UslDaj(TextLblPole)

    End Sub


End Class
