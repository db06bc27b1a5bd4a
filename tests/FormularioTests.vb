''' <summary>
''' Tests of frm_Principal built as the host program builds it, checking its colours, size,
''' permission, buttons, lists, single instance and translation against a fresh database.
''' </summary>
<TestFixture>
Public Class FormularioTests
    ''' <summary>
    ''' Declared as Object, so calls such as State and Open on it are late bound.
    ''' </summary>
    Private _conexion As Object
    Private _forma As Mascotas.frm_Principal

    ' The host start, with a closed connection and a client that has no pets.
    <SetUp>
    Public Sub ArrancaDesdeElAnfitrion()
        _conexion = NuevaConexion()
        ' The connection is still closed when it is passed here; the first test checks that
        ' building the form leaves it open.
        _forma = New Mascotas.frm_Principal(_conexion, "", "", New Utilidades.Redimensionar(_conexion, "", ""), "Español", 1, -1)
    End Sub

    <Test>
    Public Sub ElArranqueTomaColoresTamañoYPermisoDeLaBaseDeDatos()
        Assert.AreEqual(ConnectionState.Open, _conexion.State)
        For Each nombre As String In New String() {"btnSalir", "btnNuevo", "btnAceptar", "btnCancelar", "btnHistorial", "btnEliminar", "PanelTactilMascotas", "frDatosDueno"}
            Assert.AreEqual(1, _forma.Controls.Find(nombre, True).Length, nombre)
        Next
        ' Colours are compared through ToArgb because Color equality also compares names, and a
        ' colour from FromHtml need not carry the same name as one read elsewhere.
        Assert.AreEqual(ColorTranslator.FromHtml("#E8F0F8").ToArgb(), _forma.BackColor.ToArgb())
        Assert.AreEqual(ColorTranslator.FromHtml("#F8FFF0").ToArgb(), Buscar(_forma, "txtnombre").BackColor.ToArgb())
        Assert.AreEqual(New Size(1024, 700), _forma.Size)
        ' Reads the private field by reflection; GetValue returns an Object, which IsTrue takes
        ' under late binding.
        Assert.IsTrue(GetType(Mascotas.frm_Principal).GetField("_canModify", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(_forma))
        ' A short name that no row matches, which gives False.
        Assert.IsFalse(New Utilidades.Colorear(_conexion, "", "", "App.Mascotas.frm_Principal").ObtenerRestriccionModificar("frm_Otro"))
    End Sub

    <Test>
    Public Sub EliminarMuestraLosBotonesYElMensaje()
        Clic(Buscar(_forma, "btnEliminar"))
        ' The form is never shown, so SeMuestra detaches the control first; otherwise Visible
        ' would read False for every child.
        Assert.IsTrue(SeMuestra(Buscar(_forma, "lblMensajeEliminar")))
        Assert.IsTrue(SeMuestra(Buscar(_forma, "fm_boton")))
    End Sub

    <Test>
    Public Sub CancelarOcultaLosBotonesYSinMascotasLoDice()
        Clic(Buscar(_forma, "btnEliminar"))
        Clic(Buscar(_forma, "btnCancelar"))
        Assert.IsFalse(Buscar(_forma, "txtnombre").Enabled)
        Assert.IsTrue(SeMuestra(Buscar(_forma, "txtnohaydatos")))
        Assert.IsFalse(SeMuestra(Buscar(_forma, "fm_boton")))
    End Sub

    <Test>
    Public Sub LaListaDeRazasVieneDeLaTabla()
        Dim razas As ComboBox = Buscar(_forma, "cbRaza")
        _forma.CargarComboRazas(razas)
        Assert.AreEqual(5, razas.Items.Count)
        Assert.AreEqual("Labrador", razas.GetItemText(razas.Items(1)))
    End Sub

    <Test>
    Public Sub UnaVentanaPorAnfitrionHastaQueSeSale()
        Dim resizer As New Utilidades.Redimensionar(_conexion, "", "")
        ' Reading Handle makes WinForms create the window handle before the exit click.
        Dim primera As Mascotas.frm_Principal = Mascotas.frm_Principal.Instance(_conexion, "", "", resizer, "Español", 1, -1)
        Assert.AreSame(primera, Mascotas.frm_Principal.Instance(_conexion, "", "", resizer, "Español", 1, -1))
        Assert.AreNotEqual(IntPtr.Zero, primera.Handle)
        Clic(Buscar(primera, "btnSalir"))
        Assert.AreNotSame(primera, Mascotas.frm_Principal.Instance(_conexion, "", "", resizer, "Español", 1, -1))
    End Sub

    <Test>
    Public Sub TraduceLosTextosQueLaBaseDeDatosGuarda()
        Dim baseDatos As New Utilidades.ConexionBD(_conexion)
        ' The values have no column list, so they follow the table's column order: form, control,
        ' text, as Idiomas reads them.
        baseDatos.GrabacionBD("INSERT INTO Traducciones VALUES ('frm_Principal', 'btnSalir', 'Exit')")
        ' Idiomas matches rows on the form's Name, frm_Principal.
        Call New Utilidades.Idiomas().TraducirFormulario(_conexion, _forma)
        Assert.AreEqual("Exit", Buscar(_forma, "btnSalir").Text)
    End Sub
End Class
