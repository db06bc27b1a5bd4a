' Reads the size of the program's windows from the table Dimensiones and resizes a form to it.
Namespace Utilidades
    Public Class Redimensionar
        Private ReadOnly _conexion As OleDbConnection

        Public Sub New(ByVal conexion As OleDbConnection, ByVal disco As String, ByVal procesador As String)
            _conexion = conexion
        End Sub

        Public Sub ObtenerDimensiones(ByRef ancho As Double, ByRef alto As Double)
            Dim datos As New DataSet
            Dim adaptador As New OleDbDataAdapter("SELECT Ancho, Alto FROM Dimensiones", _conexion)
            adaptador.Fill(datos, "Dimensiones")
            ancho = datos.Tables("Dimensiones").Rows(0)("Ancho")
            alto = datos.Tables("Dimensiones").Rows(0)("Alto")
        End Sub

        ' Sets the form to nuevoAncho x nuevoAlto; with escalarControles its controls are scaled
        ' by the same proportion.
        Public Sub CambiarTamaño(ByVal formulario As Form, ByVal ancho As Double, ByVal alto As Double, ByVal nuevoAncho As Double, ByVal nuevoAlto As Double, ByVal escalarControles As Boolean)
            If escalarControles Then
                Dim factor As New SizeF(CSng(nuevoAncho / ancho), CSng(nuevoAlto / alto))
                For Each control As Control In formulario.Controls
                    control.Scale(factor)
                Next
            End If
            formulario.Size = New Size(CInt(nuevoAncho), CInt(nuevoAlto))
        End Sub
    End Class
End Namespace
