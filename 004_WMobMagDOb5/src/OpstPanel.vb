''' <summary>
''' Tab page used as a panel on OpstForm, with a fixed light orange default background that
''' PostaviBojaRGB can replace, and anchoring on all four sides.
''' </summary>
Public Class OpstPanel
    Inherits System.Windows.Forms.TabPage

    Public Sub New()
        MyBase.New()

        Me.BackColor = Drawing.Color.FromArgb(254, 224, 174)
        Me.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
    End Sub

    Public Sub PostaviBojaRGB(ByVal R As Integer, ByVal G As Integer, ByVal B As Integer)
        Me.BackColor = Drawing.Color.FromArgb(R, G, B)
    End Sub


    ''' <summary>
    ''' OpstTextBox calls this with itself on Enter or Down.
    ''' </summary>
    Public Overridable Function SlednaKontrola(ByVal OdKontrol As Control) As Control

    End Function

    ''' <summary>
    ''' OpstTextBox calls this with itself on Up.
    ''' </summary>
    Public Overridable Function PrethodnaKontrola(ByVal OdKontrol As Control) As Control

    End Function

End Class
