''' <summary>
''' Tests of ConexionBD's list-based writes, a saved command, rejection of unknown names, and the
''' item limit, each test on its own fresh database.
''' </summary>
<TestFixture>
Public Class DatosTests
    <Test>
    Public Sub InsertaYActualizaUnaMascotaConValoresComoParametros()
        Dim baseDatos As New Utilidades.ConexionBD(NuevaConexion())
        baseDatos._conexion.Open()
        ' The quotes are doubled as the lists require. The Notas value holds a comma and quotes,
        ' to show that SepararDatos does not split it there. The ID is given so that the update
        ' can target this row.
        baseDatos.Insert_BD_Local("Mascotas", "Codcliente='1', Nombre='O''Neill', Notas='''Grande'', tranquilo', Color='Canela', ID='7', ", "", False, "")
        baseDatos.Update_BD_Local("Mascotas", "Nombre='Toby', Color='Negro', ", "", False, "ID='7", False, "", "", "", -1)
        Dim lector As DataTableReader = baseDatos.ConsultaBD_DataTableReader("SELECT * FROM Mascota WHERE id_cliente=1 AND id_mascota=7")
        Assert.IsTrue(lector.Read())
        Assert.AreEqual("Toby", lector("nombre"))
        Assert.AreEqual("Negro", lector("pelocolor"))
        Assert.AreEqual("'Grande', tranquilo", lector("notas"))
        ' No row has ID 8, so this update changes nothing and the earlier name stays.
        baseDatos.Update_BD_Local("Mascotas", "Nombre='Rex', ", "", False, "ID='8", False, "", "", "", -1)
        lector = baseDatos.ConsultaBD_DataTableReader("SELECT Nombre FROM Mascotas")
        lector.Read()
        Assert.AreEqual("Toby", lector("Nombre"), "only the row of the condition changes")
    End Sub

    <Test>
    Public Sub GurMascotaEliminaSoloEsaMascota()
        Dim baseDatos As New Utilidades.ConexionBD(NuevaConexion())
        baseDatos._conexion.Open()
        baseDatos.Insert_BD_Local("Mascotas", "Codcliente='1', Nombre='Rex', ID='41', ", "", False, "")
        baseDatos.Insert_BD_Local("Mascotas", "Codcliente='1', Nombre='Luna', ID='42', ", "", False, "")
        ' A saved command name followed by one argument; of the two pets, only the one with ID 42
        ' should go.
        baseDatos.GrabacionBD("GUR_MASCOTA 42")
        Dim lector As DataTableReader = baseDatos.ConsultaBD_DataTableReader("SELECT ID FROM Mascotas")
        Assert.IsTrue(lector.Read())
        Assert.AreEqual(41, lector("ID"))
        Assert.IsFalse(lector.Read())
    End Sub

    <Test>
    Public Sub RechazaTablaOColumnaDesconocida()
        Dim baseDatos As New Utilidades.ConexionBD(NuevaConexion())
        baseDatos._conexion.Open()
        ' Neither the table Perros nor the column Apodo exists, so the database rejects the
        ' statement; Assert.Catch accepts an exception of any type.
        Assert.Catch(Sub() baseDatos.Insert_BD_Local("Perros", "Nombre='Rex', ", "", False, ""))
        Assert.Catch(Sub() baseDatos.Update_BD_Local("Mascotas", "Apodo='Rex', ", "", False, "ID='1", False, "", "", "", -1))
    End Sub

    <Test>
    Public Sub ElLimiteDeElementosSeAlcanzaConElUltimo()
        Dim baseDatos As New Utilidades.ConexionBD(NuevaConexion())
        baseDatos._conexion.Open()
        Dim limite As New Utilidades.Utilidades1(baseDatos, "", "", "MASCOTAS", "")
        ' Inserts 49 rows, one short of the limit; the 50th row then makes the check turn True.
        For numero As Integer = 1 To Utilidades.Utilidades1.LimiteItems - 1
            baseDatos.GrabacionBD("INSERT INTO Mascotas (Codcliente) VALUES (1)")
        Next
        Assert.IsFalse(limite.ComprobarLimiteItems("Mascotas"))
        baseDatos.GrabacionBD("INSERT INTO Mascotas (Codcliente) VALUES (1)")
        Assert.IsTrue(limite.ComprobarLimiteItems("Mascotas"))
    End Sub
End Class
