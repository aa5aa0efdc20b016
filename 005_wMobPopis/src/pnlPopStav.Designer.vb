Partial Class pnlPopStav
    Inherits wMobPopis.OpstPanel

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        '
        'pnlPopStav
        '
        Me.Text = "pnlPopStav"
    End Sub

#End Region

End Class
