Namespace Mascotas
Partial Class frm_Principal
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label5 As Label
    Friend WithEvents txtnohaydatos As TextBox
    Friend WithEvents cbEspecie As TextBox
    Friend WithEvents Label23 As Label
    Friend WithEvents Label27 As Label
    Friend WithEvents lblDll As Label
End Class
End Namespace
