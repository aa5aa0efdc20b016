Partial Public Class pnlOeDok

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        'pnlOeDok
        Me.Text = "pnlOeDok"
    End Sub

End Class
