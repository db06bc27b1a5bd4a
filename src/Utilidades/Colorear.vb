' Reads a form's colours, by the form's full name, and its modify permission, by its name, from
' the table Formularios.
Namespace Utilidades
    ''' <summary>
    ''' The colours are read once, in the constructor, but the permission is read again from the
    ''' table on every call.
    ''' </summary>
    Public Class Colorear
        Private ReadOnly _conexion As OleDbConnection
        Private _colorTextBox, _colorFoco, _colorResalto, _colorFondo As Color

        Public Sub New(ByVal conexion As OleDbConnection, ByVal disco As String, ByVal procesador As String, ByVal nombreFormulario As String)
            _conexion = conexion
            ' Rows are matched on NombreCompleto. If no row matches, the colours stay Color.Empty;
            ' if several rows match, the last one wins.
            For Each fila As DataRow In LeerFormularios().Rows
                If fila("NombreCompleto") = nombreFormulario Then
                    _colorTextBox = ColorTranslator.FromHtml(fila("ColorTextBox"))
                    _colorFoco = ColorTranslator.FromHtml(fila("ColorFoco"))
                    _colorResalto = ColorTranslator.FromHtml(fila("ColorResalto"))
                    _colorFondo = ColorTranslator.FromHtml(fila("ColorFondo"))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Each call runs a new query and loads the whole table.
        ''' </summary>
        Private Function LeerFormularios() As DataTable
            Dim datos As New DataSet
            Dim adaptador As New OleDbDataAdapter("SELECT * FROM Formularios", _conexion)
            adaptador.Fill(datos, "Formularios")
            Return datos.Tables("Formularios")
        End Function

        Public Function ObtenercolorTextBox() As Color
            Return _colorTextBox
        End Function

        Public Function ObtenerColor_Foco() As Color
            Return _colorFoco
        End Function

        Public Function ObtenerColor_Resalto() As Color
            Return _colorResalto
        End Function

        ''' <summary>
        ''' Matched on the short Nombre, not on NombreCompleto. The first matching row decides: its
        ''' Modificar value gives True when it is non-zero. No matching row gives False. A null
        ''' Modificar makes CLng throw.
        ''' </summary>
        Public Function ObtenerRestriccionModificar(ByVal nombreFormulario As String) As Boolean
            For Each fila As DataRow In LeerFormularios().Rows
                If fila("Nombre") = nombreFormulario Then Return CLng(fila("Modificar")) <> 0
            Next
            Return False
        End Function

        ''' <summary>
        ''' Recurses through every level of nested controls. Only a Form gets the background colour,
        ''' and every TextBox at any depth gets the text box colour. The focus and highlight colours
        ''' are not applied here; they are only returned by their getters.
        ''' </summary>
        Public Sub ColorearFormulario(ByVal formulario As Control)
            If TypeOf formulario Is Form Then formulario.BackColor = _colorFondo
            For Each control As Control In formulario.Controls
                If TypeOf control Is TextBox Then control.BackColor = _colorTextBox
                ColorearFormulario(control)
            Next
        End Sub
    End Class
End Namespace
