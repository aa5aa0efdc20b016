''' <summary>
''' Builds a light-blue panel, 20 pixels narrower than the primary screen's working area and 80
''' high, centred on that area and raised 20 pixels. It holds one bold Arial label showing the given
''' text, or "..." when the text is empty. Both constructors go through CistoNew, and the Paint
''' handler draws a black one-pixel-inset border.
''' </summary>
Public Class pnlStatus
    Inherits System.Windows.Forms.Panel
    Private lblPor As New System.Windows.Forms.Label

    Public Sub New()
        CistoNew("")
    End Sub

    Public Sub New(ByVal sPor As String)
        CistoNew(sPor)
    End Sub
    Private Sub CistoNew(ByVal sPor As String)
        If sPor = "" Then
            sPor = "..."
        End If
        Me.Size = New Size(Screen.PrimaryScreen.WorkingArea.Width - 20, 80)
        Me.BackColor = Color.LightBlue
        Me.Location = New Point(CInt((Screen.PrimaryScreen.WorkingArea.Width / 2) - (Me.Width / 2)), CInt((Screen.PrimaryScreen.WorkingArea.Height / 2) - (Me.Height / 2)) - 20)
        With lblPor
            .Width = Me.Width - 4
            .Font = New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Bold)
            .TextAlign = Drawing.ContentAlignment.TopCenter
            ' Centring uses the label's default height, since only its width is set.
            .Top = CInt((Me.Height / 2) - (.Height / 2))
            .Left = CInt((Me.Width / 2) - (.Width / 2))
            .Text = sPor
        End With
        Me.Controls.Add(lblPor)
    End Sub
    Private Sub pnlStatus_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Using penRub As New System.Drawing.Pen(System.Drawing.Color.Black)
            e.Graphics.DrawRectangle(penRub, 1, 1, Me.Width - 3, Me.Height - 3)
        End Using
    End Sub

End Class
