' A client's history, shown in a grid that Data.DatabaseUtils.LoadGridData fills on load.
Namespace Clientes
    ''' <summary>
    ''' The constructor only keeps the values that the grid query needs; nothing is read from the
    ''' database until the form's Load event.
    ''' </summary>
    Public Class frmHistorial
        Inherits Form

        Private ReadOnly _conexion As OleDbConnection
        Private ReadOnly _valorMigracion As String
        Private ReadOnly _migracion As Boolean
        Private ReadOnly _codCliente As Long
        ''' <summary>
        ''' Created with the field, so it exists before the constructor adds it; its name lets
        ''' Controls.Find reach the grid.
        ''' </summary>
        Private ReadOnly _rejilla As New DataGridView With {.Name = "dgHistorial", .Dock = DockStyle.Fill}

        Public Sub New(ByVal conexion As OleDbConnection, ByVal disco As String, ByVal proc As String, ByVal tamaño As Utilidades.Redimensionar, ByVal idiomaTrad As String, ByVal valorMigracion As String, ByVal migracion As Boolean, ByVal codUltimoRegistro As Long, ByVal codCliente As Long)
            _conexion = conexion
            _valorMigracion = valorMigracion
            _migracion = migracion
            _codCliente = codCliente
            Text = Constantes.NOMBRE_APP
            Size = New Size(700, 500)
            Dim cerrar As New Button With {.Name = "btnCerrar", .Text = "Cerrar", .Dock = DockStyle.Bottom, .Height = 40}
            AddHandler cerrar.Click, AddressOf OnCerrarClick
            ' The grid, which fills, is added before the bottom button because WinForms docks the
            ' later-added control first, so the grid takes only the space that the button leaves.
            Controls.Add(_rejilla)
            Controls.Add(cerrar)
        End Sub

        ''' <summary>
        ''' Load fires once, the first time the form is shown, so the grid is filled after its
        ''' handle exists and not again on later activations.
        ''' </summary>
        Private Sub OnHistorialLoad(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            Data.DatabaseUtils.LoadGridData(_conexion, _codCliente, _rejilla, _valorMigracion, _migracion)
        End Sub

        Private Sub OnCerrarClick(ByVal sender As Object, ByVal e As EventArgs)
            Close()
        End Sub
    End Class
End Namespace
