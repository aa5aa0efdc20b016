Partial Class pnlKonfig
    Inherits OpstPanel

    'Overrides dispose so it can clean up the component list.
    'Added by the Windows Form designer
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        '
        'frmDokStav
        '
        Me.Text = "frmDokStav"

    End Sub

End Class
