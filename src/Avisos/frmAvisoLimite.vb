' Modal notice that a table has reached the program's item limit.
Namespace Avisos
    Public Class frmAvisoLimite
        Inherits Form

        Public Sub New(ByVal conexion As OleDbConnection, ByVal disco As String, ByVal proc As String, ByVal tamaño As Utilidades.Redimensionar, ByVal idiomaTrad As String, ByVal tabla As String)
            Text = Clientes.Constantes.NOMBRE_APP
            StartPosition = FormStartPosition.CenterScreen
            Dim mensaje As New Label With {.Name = "lblMensaje", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter,
                .Text = "Se ha alcanzado el límite de elementos de la tabla " & tabla & "."}
            Dim aceptar As New Button With {.Name = "btnAceptar", .Text = "Aceptar", .Dock = DockStyle.Bottom, .Height = 40, .DialogResult = DialogResult.OK}
            Controls.Add(mensaje)
            Controls.Add(aceptar)
            AcceptButton = aceptar
            ' The notice takes half the width and a quarter of the height of the program's windows.
            Dim ancho, alto As Double
            tamaño.ObtenerDimensiones(ancho, alto)
            tamaño.CambiarTamaño(Me, Width, Height, ancho / 2, alto / 4, True)
        End Sub
    End Class
End Namespace
