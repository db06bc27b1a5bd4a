''' <summary>
''' Tests of the touch panel's click event and of the text of the limit notice.
''' </summary>
<TestFixture>
Public Class ControlesTests
    <Test>
    Public Sub ElClicDeUnObjetoEntregaSuValor()
        Dim panel As New PanelTactil.PanelTactil
        Dim objeto As New PanelTactil.ObjetoPanel With {.Valor = 42L, .TextoBoton = "Rex"}
        Dim recibido As Object = Nothing
        AddHandler objeto.ClickBoton, Sub(sender As Object, e As PanelTactil.ObjetoPanel) recibido = e.Valor
        panel.MostrarLista(New List(Of Object) From {objeto})
        ' The first child of the panel is the item, and the item's first child is its inner
        ' button, because the button is added before the label.
        Clic(panel.Controls(0).Controls(0))
        Assert.AreEqual(42L, recibido)
    End Sub

    <Test>
    Public Sub ElAvisoNombraLaTabla()
        Dim conexion As Object = NuevaConexion()
        conexion.Open()
        ' Redimensionar reads the Dimensiones table while the notice is being built, so the
        ' connection has to be open first.
        Dim aviso As New Avisos.frmAvisoLimite(conexion, "", "", New Utilidades.Redimensionar(conexion, "", ""), "Español", "Mascotas")
        StringAssert.Contains("Mascotas", Buscar(aviso, "lblMensaje").Text)
    End Sub
End Class
