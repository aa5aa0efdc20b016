Partial Class MsgKraj
    Inherits System.Windows.Forms.Form

    Friend WithEvents KopceDA As System.Windows.Forms.Button
    Friend WithEvents KopceNE As System.Windows.Forms.Button

    Friend WithEvents lblPoraka As System.Windows.Forms.Label
    Friend WithEvents lblPoraka2 As System.Windows.Forms.Label

End Class
