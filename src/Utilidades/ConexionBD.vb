' Holds the program's OleDb connection and runs its queries and writes. Insert_BD_Local and
' Update_BD_Local take the "col='val', " lists that the forms build, in which a quote inside a
' value is doubled, and send the values as parameters. A query may take values for its ? marks.
Namespace Utilidades
    Public Class ConexionBD
        ''' <summary>
        ''' A public field, so callers such as the tests open it directly.
        ''' </summary>
        Public _conexion As OleDbConnection

        Public Sub New(ByVal conexion As OleDbConnection)
            _conexion = conexion
        End Sub

        ''' <summary>
        ''' The connection is opened here, so a missing database file or provider shows up as an
        ''' exception from this call.
        ''' </summary>
        Public Shared Function AbrirConexion() As ConexionBD
            Dim conexion As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Application.StartupPath & "\Base\Mascotas.accdb")
            conexion.Open()
            Return New ConexionBD(conexion)
        End Function

        ''' <summary>
        ''' Values bind by position to the ? marks in the query, in the order given, and the
        ''' parameter names are ignored. The whole result is loaded into a DataTable, so the reader
        ''' that is returned does not keep the connection busy.
        ''' </summary>
        Public Function ConsultaBD_DataTableReader(ByVal sql As String, ByVal ParamArray valores() As Object) As DataTableReader
            Dim datos As New DataSet
            Dim adaptador As New OleDbDataAdapter(sql, _conexion)
            For Each valor As Object In valores
                adaptador.SelectCommand.Parameters.AddWithValue("?", valor)
            Next
            adaptador.Fill(datos, "Consulta")
            Return datos.Tables("Consulta").CreateDataReader()
        End Function

        ''' <summary>
        ''' The text runs as given, with no parameters, so the caller must supply a complete
        ''' statement.
        ''' </summary>
        Public Sub GrabacionBD(ByVal sql As String)
            Dim comando As New OleDbCommand(sql, _conexion)
            comando.ExecuteNonQuery()
        End Sub

        Public Sub Insert_BD_Local(ByVal tabla As String, ByVal datos As String, ByVal valorMigracion As String, ByVal migracion As Boolean, ByVal extra As String)
            Dim columnas As New List(Of String)
            Dim valores As New List(Of String)
            SepararDatos(datos, columnas, valores)
            ' For "Codcliente='1', Nombre='O''Neill', " this builds INSERT INTO [Mascotas]
            ' ([Codcliente], [Nombre]) VALUES (?, ?) and sends 1 and O'Neill. Every value goes as
            ' a string, and the database converts it to the column's type.
            Dim comando As New OleDbCommand("INSERT INTO [" & tabla & "] ([" & String.Join("], [", columnas) & "]) VALUES (" & String.Join(", ", valores.ConvertAll(Function(v) "?")) & ")", _conexion)
            For Each valor As String In valores
                comando.Parameters.AddWithValue("?", valor)
            Next
            comando.ExecuteNonQuery()
        End Sub

        ' The condition has the form col='val, and its value is sent as the last parameter.
        Public Sub Update_BD_Local(ByVal tabla As String, ByVal datos As String, ByVal valorMigracion As String, ByVal migracion As Boolean, ByVal condicion As String, ByVal opcion As Boolean, ByVal texto1 As String, ByVal texto2 As String, ByVal texto3 As String, ByVal numero As Integer)
            Dim columnas As New List(Of String)
            Dim valores As New List(Of String)
            SepararDatos(datos, columnas, valores)
            ' Appending "', " makes the condition read like one more list entry, so its column is
            ' always the last one.
            SepararDatos(condicion & "', ", columnas, valores)
            Dim asignaciones As New List(Of String)
            For indice As Integer = 0 To columnas.Count - 2
                asignaciones.Add("[" & columnas(indice) & "] = ?")
            Next
            ' With datos "Nombre='Toby', Color='Negro', " and condition ID='7 this gives UPDATE
            ' [Mascotas] SET [Nombre] = ?, [Color] = ? WHERE [ID] = ? with the values Toby, Negro
            ' and 7, in the same order as the marks.
            Dim comando As New OleDbCommand("UPDATE [" & tabla & "] SET " & String.Join(", ", asignaciones) & " WHERE [" & columnas(columnas.Count - 1) & "] = ?", _conexion)
            For Each valor As String In valores
                comando.Parameters.AddWithValue("?", valor)
            Next
            comando.ExecuteNonQuery()
        End Sub

        ''' <summary>
        ''' Reads "col='val', " entries from left to right into the two lists, with the quotes in
        ''' each value undoubled. A string with no =' adds nothing.
        ''' </summary>
        Private Shared Sub SepararDatos(ByVal datos As String, ByVal columnas As List(Of String), ByVal valores As List(Of String))
            Dim inicio As Integer = 0
            Do While datos.IndexOf("='", inicio) >= 0
                Dim igual As Integer = datos.IndexOf("='", inicio)
                Dim fin As Integer = igual + 2
                ' Stops at a quote that is not followed by another quote, or at the end of the
                ' string. A doubled quote is stepped over as a pair, so in Notas='''Grande'',
                ' tranquilo', the value ends only at the quote before the last comma.
                Do While fin < datos.Length AndAlso (datos(fin) <> "'"c OrElse (fin + 1 < datos.Length AndAlso datos(fin + 1) = "'"c))
                    fin += If(datos(fin) = "'"c, 2, 1)
                Loop
                columnas.Add(datos.Substring(inicio, igual - inicio).Trim())
                ' Gives 'Grande', tranquilo for the example above.
                valores.Add(datos.Substring(igual + 2, fin - igual - 2).Replace("''", "'"))
                ' Skips the closing quote, the comma and the space, so entries must be separated
                ' exactly as ComillaComa writes them; Math.Min keeps the start within the string
                ' after the last entry.
                inicio = Math.Min(fin + 3, datos.Length)
            Loop
        End Sub
    End Class
End Namespace
