' A light-blue status panel showing a single bold, centred message with a thin black border. It is
' nearly as wide as the primary screen's working area and 80 pixels high. Both constructors go
' through CistoNew, and an empty message is shown as "...".
Imports System.Windows.Forms
Imports System
Imports System.Drawing
Imports System.Data.SqlClient

Public Class pnlStatus
    Inherits Panel

    Public Sub New()
        MyBase.New()
        CistoNew("") 'DEMO:(11-8-2006)
    End Sub

    Public Sub New(ByVal sPor As String)
        MyBase.New()
        CistoNew(sPor) 'DEMO:(11-8-2006)  
    End Sub

    Private lblPor As New Label()

    Private Sub CistoNew(ByVal sPor As String) 'DEMO:(11-8-2006) 
        If sPor = "" Then
            sPor = "..."
        End If

        'Namestuvanje lokacija
        Me.Size = New Size(System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - 20, 80)
        Me.BackColor = Color.LightBlue
        ' This centres the panel, then lifts it 20 pixels. For example, a working area 240 wide
        ' gives a panel 220 wide with Left = 120 - 110 = 10.
        Me.Location = New Point( _
            CInt(System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2), _
            CInt(System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2) - 20)

        With lblPor
            .Width = Me.Width - 4
            .Font = New Font("Arial", 10, FontStyle.Bold)
            .TextAlign = ContentAlignment.TopCenter
            ' Only the label's width has been set so far, so its default height is used for
            ' vertical centring.
            .Top = CInt(Me.Height / 2 - .Height / 2)
            .Left = CInt(Me.Width / 2 - .Width / 2)
            .Text = sPor
        End With

        Me.Controls.Add(lblPor)
    End Sub

    Private Sub pnlStatus_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Using p As New Pen(Color.Black)
            ' The border is inset by one pixel, and width - 3 and height - 3 keep the right and
            ' bottom edges inside the panel.
            e.Graphics.DrawRectangle(p, 1, 1, Me.Width - 3, Me.Height - 3)
        End Using
    End Sub


End Class
