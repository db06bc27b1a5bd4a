' Gives a form's controls the texts that the table Traducciones holds for that form.
Namespace Utilidades
    Public Class Idiomas
        ''' <summary>
        ''' Loads the whole table on every call. Rows are matched on the form's Name, and Find
        ''' searches nested controls too, so every control with that name, at any depth, gets the
        ''' text. When several rows name the same control, the later row wins. Rows whose control is
        ''' not on the form are ignored.
        ''' </summary>
        Public Sub TraducirFormulario(ByVal conexion As OleDbConnection, ByVal formulario As Form)
            Dim datos As New DataSet
            Dim adaptador As New OleDbDataAdapter("SELECT * FROM Traducciones", conexion)
            adaptador.Fill(datos, "Traducciones")
            For Each fila As DataRow In datos.Tables("Traducciones").Rows
                If fila("Formulario") = formulario.Name Then
                    For Each control As Control In formulario.Controls.Find(fila("Control"), True)
                        control.Text = fila("Texto")
                    Next
                End If
            Next
        End Sub
    End Class
End Namespace
