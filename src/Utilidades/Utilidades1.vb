' The program's item limit: a table may hold at most LimiteItems rows.
Namespace Utilidades
    Public Class Utilidades1
        ''' <summary>
        ''' 50 rows.
        ''' </summary>
        Public Const LimiteItems As Integer = 50
        Private ReadOnly _baseDatos As ConexionBD

        Public Sub New(ByVal baseDatos As ConexionBD, ByVal disco As String, ByVal procesador As String, ByVal nombreBD As String, ByVal rutaInicio As String)
            _baseDatos = baseDatos
        End Sub

        Public Function ComprobarLimiteItems(ByVal tabla As String) As Boolean
            ' The table name is joined into the SQL because a parameter cannot stand for a table
            ' name.
            Dim lector As DataTableReader = _baseDatos.ConsultaBD_DataTableReader("SELECT COUNT(*) AS Total FROM [" & tabla & "]")
            lector.Read()
            ' The limit already counts as reached at exactly 50 rows: 49 rows give False.
            Return CLng(lector("Total")) >= LimiteItems
        End Function
    End Class

    Public Class VariablesIniciales
    End Class
End Namespace
