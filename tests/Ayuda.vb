' Test helpers: a fresh database made from the shipped schema, and clicks on controls of a
' form that is not shown.
Module Ayuda
    Private ReadOnly Programa As Reflection.Assembly = GetType(Utilidades.ConexionBD).Assembly

    ' The program's own OleDbConnection type, which the tests can't name beside System.Data's.
    Function NuevaConexion() As Object
        Dim carpeta As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(carpeta)
        IO.File.Copy(IO.Path.Combine(TestContext.CurrentContext.TestDirectory, "Base", "Mascotas.sql"), IO.Path.Combine(carpeta, "Mascotas.sql"))
        Return Activator.CreateInstance(Programa.GetType("System.Data.OleDb.OleDbConnection"), "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & carpeta & "\Mascotas.accdb")
    End Function

    Function Buscar(ByVal padre As Control, ByVal nombre As String) As Control
        Return padre.Controls.Find(nombre, True)(0)
    End Function

    ' Visible of a control alone, whatever the hidden form around it says.
    Function SeMuestra(ByVal control As Control) As Boolean
        control.Parent.Controls.Remove(control)
        Return control.Visible
    End Function

    Sub Clic(ByVal control As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, New Object() {EventArgs.Empty})
    End Sub
End Module
