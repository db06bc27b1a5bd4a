Namespace Mascotas
Partial Class frm_Principal
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label5 As Label
    Friend WithEvents txtnohaydatos As TextBox
    Friend WithEvents cbEspecie As TextBox
    Friend WithEvents Label23 As Label
    Friend WithEvents Label27 As Label
    Friend WithEvents lblDll As Label
    Friend WithEvents PanelTactilMascotas As PanelTactil.PanelTactil
    Friend WithEvents btnSalir As Button
    Friend WithEvents btnNuevo As Button
    Friend WithEvents btnAceptar As Button
    Friend WithEvents btnCancelar As Button
    Friend WithEvents btnHistorial As Button
    Friend WithEvents btnEliminar As Button

    'Requerido por el Diseñador de Windows Forms
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.SuspendLayout()
        Me.Name = "frm_Principal"
        Me.Text = Clientes.Constantes.NOMBRE_APP
        Me.ClientSize = New Size(1024, 700)

        ' Barra de botones para aceptar o cancelar los cambios
        Me.fm_boton = New Panel With {.Name = "fm_boton", .Location = New Point(0, 0), .Size = New Size(1024, 45), .Visible = False}
        Me.btnAceptar = New Button With {.Name = "btnAceptar", .Text = "Aceptar", .Location = New Point(160, 5), .Size = New Size(100, 35)}
        Me.btnCancelar = New Button With {.Name = "btnCancelar", .Text = "Cancelar", .Location = New Point(270, 5), .Size = New Size(100, 35)}
        Me.lblMensajeEliminar = New Label With {.Name = "lblMensajeEliminar", .Text = "Pulse Aceptar para eliminar la mascota", .Location = New Point(380, 14), .AutoSize = True, .Visible = False}
        Me.fm_boton.Controls.AddRange(New Control() {Me.btnAceptar, Me.btnCancelar, Me.lblMensajeEliminar})

        ' Botones de la ficha
        Me.btnNuevo = New Button With {.Name = "btnNuevo", .Text = "Nuevo", .Location = New Point(160, 5), .Size = New Size(100, 35)}
        Me.btnEliminar = New Button With {.Name = "btnEliminar", .Text = "Eliminar", .Location = New Point(270, 5), .Size = New Size(100, 35)}
        Me.btnHistorial = New Button With {.Name = "btnHistorial", .Text = "Historial", .Location = New Point(380, 5), .Size = New Size(100, 35)}
        Me.btnSalir = New Button With {.Name = "btnSalir", .Text = "Salir", .Location = New Point(910, 5), .Size = New Size(100, 35)}
        Me.PanelTactilMascotas = New PanelTactil.PanelTactil With {.Name = "PanelTactilMascotas", .Location = New Point(5, 50), .Size = New Size(145, 640)}
        Me.lblDll = New Label With {.Name = "lblDll", .Location = New Point(5, 5), .AutoSize = True, .Visible = False}

        ' Datos de la mascota
        Me.frHijo = New Panel With {.Name = "frHijo", .Location = New Point(160, 50), .Size = New Size(855, 640)}
        Me.lblCodigo = New Label With {.Name = "lblCodigo", .Text = "Código", .Location = New Point(10, 13), .AutoSize = True}
        Me.txtcodigo = New TextBox With {.Name = "txtcodigo", .Location = New Point(70, 10), .Size = New Size(140, 20)}
        Me.txtnombre = New TextBox With {.Name = "txtnombre", .Location = New Point(70, 40), .Size = New Size(140, 20)}
        Me.txtIdentificacion = New TextBox With {.Name = "txtIdentificacion", .Location = New Point(70, 70), .Size = New Size(140, 20)}
        Me.dpNacimiento = New DateTimePicker With {.Name = "dpNacimiento", .Format = DateTimePickerFormat.Short, .Location = New Point(70, 100), .Size = New Size(140, 20)}
        Me.cbEspecie = New TextBox With {.Name = "cbEspecie", .Location = New Point(70, 130), .Size = New Size(140, 20)}
        Me.cbRaza = New ComboBox With {.Name = "cbRaza", .Location = New Point(70, 160), .Size = New Size(140, 21)}
        Me.txtPeso = New TextBox With {.Name = "txtPeso", .Location = New Point(70, 190), .Size = New Size(140, 20)}
        Me.txtAlzada = New TextBox With {.Name = "txtAlzada", .Location = New Point(70, 220), .Size = New Size(140, 20)}
        Me.txtColor = New TextBox With {.Name = "txtColor", .Location = New Point(70, 250), .Size = New Size(140, 20)}
        Me.cbSexo = New ComboBox With {.Name = "cbSexo", .Location = New Point(70, 280), .Size = New Size(140, 21)}
        Me.cbSexo.Items.AddRange(New Object() {"Macho", "Hembra"})
        Me.txtTipoPelo = New TextBox With {.Name = "txtTipoPelo", .Location = New Point(70, 310), .Size = New Size(140, 20)}
        Me.dpFechaAlta = New DateTimePicker With {.Name = "dpFechaAlta", .Format = DateTimePickerFormat.Short, .Location = New Point(70, 340), .Size = New Size(140, 20)}
        Me.txtUltimaVisita = New TextBox With {.Name = "txtUltimaVisita", .Location = New Point(70, 370), .Size = New Size(140, 20)}
        Me.txtAtendidoPor = New TextBox With {.Name = "txtAtendidoPor", .Location = New Point(70, 400), .Size = New Size(140, 20)}
        Me.chkEstado = New CheckBox With {.Name = "chkEstado", .Checked = True, .Location = New Point(70, 430), .Size = New Size(20, 20)}
        Me.Label3 = New Label With {.Name = "Label3", .Location = New Point(95, 433), .AutoSize = True}

        ' Fotos
        Me.picFoto = New PictureBox With {.Name = "picFoto", .Location = New Point(230, 10), .Size = New Size(200, 200), .SizeMode = PictureBoxSizeMode.Zoom, .Visible = False}
        Me.Label27 = New Label With {.Name = "Label27", .Text = "Pulse para añadir una foto", .Location = New Point(230, 100), .AutoSize = True}
        Me.picFoto_1 = New PictureBox With {.Name = "picFoto_1", .Location = New Point(230, 250), .Size = New Size(64, 64), .SizeMode = PictureBoxSizeMode.Zoom, .BorderStyle = BorderStyle.FixedSingle}
        Me.picFoto_2 = New PictureBox With {.Name = "picFoto_2", .Location = New Point(298, 250), .Size = New Size(64, 64), .SizeMode = PictureBoxSizeMode.Zoom, .BorderStyle = BorderStyle.FixedSingle}
        Me.picFoto_3 = New PictureBox With {.Name = "picFoto_3", .Location = New Point(366, 250), .Size = New Size(64, 64), .SizeMode = PictureBoxSizeMode.Zoom, .BorderStyle = BorderStyle.FixedSingle}
        Me.picFoto_4 = New PictureBox With {.Name = "picFoto_4", .Location = New Point(230, 318), .Size = New Size(64, 64), .SizeMode = PictureBoxSizeMode.Zoom, .BorderStyle = BorderStyle.FixedSingle}
        Me.picFoto_5 = New PictureBox With {.Name = "picFoto_5", .Location = New Point(298, 318), .Size = New Size(64, 64), .SizeMode = PictureBoxSizeMode.Zoom, .BorderStyle = BorderStyle.FixedSingle}
        Me.picFoto_6 = New PictureBox With {.Name = "picFoto_6", .Location = New Point(366, 318), .Size = New Size(64, 64), .SizeMode = PictureBoxSizeMode.Zoom, .BorderStyle = BorderStyle.FixedSingle}
        Me.objpanel_Fotos = New PanelTactil.ObjetoPanel With {.Name = "objpanel_Fotos", .TextoBoton = "Cambiar foto", .Location = New Point(230, 215), .Size = New Size(200, 30)}
        Me.Label23 = New Label With {.Name = "Label23", .Text = "Fotos", .Location = New Point(230, 390), .AutoSize = True}
        Me.PanelTactilFotos = New PanelTactil.PanelTactil With {.Name = "PanelTactilFotos", .Location = New Point(230, 410), .Size = New Size(200, 50)}

        ' Datos del dueño
        Me.frDatosDueno = New GroupBox With {.Name = "frDatosDueno", .Text = "Dueño", .Location = New Point(445, 5), .Size = New Size(400, 330)}
        Me.txtCliente_Nombre = New TextBox With {.Name = "txtCliente_Nombre", .ReadOnly = True, .Location = New Point(10, 20), .Size = New Size(380, 20)}
        Me.txtCliente_Apellidos = New TextBox With {.Name = "txtCliente_Apellidos", .ReadOnly = True, .Location = New Point(10, 50), .Size = New Size(380, 20)}
        Me.txtCliente_DNI = New TextBox With {.Name = "txtCliente_DNI", .ReadOnly = True, .Location = New Point(10, 80), .Size = New Size(380, 20)}
        Me.txtCliente_Movil = New TextBox With {.Name = "txtCliente_Movil", .ReadOnly = True, .Location = New Point(10, 110), .Size = New Size(380, 20)}
        Me.txtCliente_Fijo = New TextBox With {.Name = "txtCliente_Fijo", .ReadOnly = True, .Location = New Point(10, 140), .Size = New Size(380, 20)}
        Me.txtCliente_Email = New TextBox With {.Name = "txtCliente_Email", .ReadOnly = True, .Location = New Point(10, 170), .Size = New Size(380, 20)}
        Me.txtCliente_Direccion = New TextBox With {.Name = "txtCliente_Direccion", .ReadOnly = True, .Location = New Point(10, 200), .Size = New Size(380, 20)}
        Me.txtCliente_Poblacion = New TextBox With {.Name = "txtCliente_Poblacion", .ReadOnly = True, .Location = New Point(10, 230), .Size = New Size(380, 20)}
        Me.txtCliente_Provincia = New TextBox With {.Name = "txtCliente_Provincia", .ReadOnly = True, .Location = New Point(10, 260), .Size = New Size(380, 20)}
        Me.txtCliente_CP = New TextBox With {.Name = "txtCliente_CP", .ReadOnly = True, .Location = New Point(10, 290), .Size = New Size(380, 20)}
        Me.frDatosDueno.Controls.AddRange(New Control() {Me.txtCliente_Nombre, Me.txtCliente_Apellidos, Me.txtCliente_DNI, Me.txtCliente_Movil, Me.txtCliente_Fijo, Me.txtCliente_Email, Me.txtCliente_Direccion, Me.txtCliente_Poblacion, Me.txtCliente_Provincia, Me.txtCliente_CP})

        ' Alergias, enfermedades y notas, con los caracteres que quedan
        Me.Label5 = New Label With {.Name = "Label5", .Text = "Alergias, enfermedades y notas", .Location = New Point(10, 470), .AutoSize = True}
        Me.txtAlergias = New TextBox With {.Name = "txtAlergias", .Multiline = True, .MaxLength = 500, .Location = New Point(10, 490), .Size = New Size(270, 110)}
        Me.txtEnfermedades = New TextBox With {.Name = "txtEnfermedades", .Multiline = True, .MaxLength = 500, .Location = New Point(290, 490), .Size = New Size(270, 110)}
        Me.txtNotas = New TextBox With {.Name = "txtNotas", .Multiline = True, .MaxLength = 500, .Location = New Point(570, 490), .Size = New Size(275, 110)}
        Me.lblAlergias = New Label With {.Name = "lblAlergias", .Text = "500", .Location = New Point(10, 605), .AutoSize = True}
        Me.lblEnfermedades = New Label With {.Name = "lblEnfermedades", .Text = "500", .Location = New Point(290, 605), .AutoSize = True}
        Me.lblNotas = New Label With {.Name = "lblNotas", .Text = "500", .Location = New Point(570, 605), .AutoSize = True}
        Me.txtnohaydatos = New TextBox With {.Name = "txtnohaydatos", .Text = "No hay mascotas", .ReadOnly = True, .Size = New Size(270, 20), .Visible = False}

        Me.frHijo.Controls.AddRange(New Control() {Me.lblCodigo, Me.txtcodigo, Me.txtnombre, Me.txtIdentificacion, Me.dpNacimiento, Me.cbEspecie, Me.cbRaza, Me.txtPeso, Me.txtAlzada, Me.txtColor, Me.cbSexo, Me.txtTipoPelo, Me.dpFechaAlta, Me.txtUltimaVisita, Me.txtAtendidoPor, Me.chkEstado, Me.Label3,
            Me.Label27, Me.picFoto, Me.picFoto_1, Me.picFoto_2, Me.picFoto_3, Me.picFoto_4, Me.picFoto_5, Me.picFoto_6, Me.objpanel_Fotos, Me.Label23, Me.PanelTactilFotos, Me.frDatosDueno,
            Me.txtnohaydatos, Me.Label5, Me.txtAlergias, Me.txtEnfermedades, Me.txtNotas, Me.lblAlergias, Me.lblEnfermedades, Me.lblNotas})
        Me.Controls.AddRange(New Control() {Me.fm_boton, Me.lblDll, Me.btnNuevo, Me.btnEliminar, Me.btnHistorial, Me.btnSalir, Me.PanelTactilMascotas, Me.frHijo})

        ' Eventos
        AddHandler Me.btnSalir.Click, AddressOf Me.OnExitClick
        AddHandler Me.btnNuevo.Click, AddressOf Me.AddPetRecord
        AddHandler Me.btnAceptar.Click, AddressOf Me.OnAcceptClick
        AddHandler Me.btnCancelar.Click, AddressOf Me.OnCancelClick
        AddHandler Me.btnHistorial.Click, AddressOf Me.OnHistorialClick
        AddHandler Me.btnEliminar.Click, AddressOf Me.OnDeleteClick
        For Each campo As Control In New Control() {Me.txtcodigo, Me.txtnombre, Me.txtIdentificacion, Me.cbEspecie, Me.cbRaza, Me.txtPeso, Me.txtAlzada, Me.txtColor, Me.cbSexo, Me.txtTipoPelo, Me.txtUltimaVisita, Me.txtAtendidoPor}
            AddHandler campo.TextChanged, AddressOf Me.OnFieldChanged
        Next
        AddHandler Me.dpNacimiento.ValueChanged, AddressOf Me.OnFieldChanged
        AddHandler Me.dpFechaAlta.ValueChanged, AddressOf Me.OnFieldChanged
        AddHandler Me.chkEstado.CheckedChanged, AddressOf Me.OnFieldChanged
        AddHandler Me.chkEstado.CheckedChanged, AddressOf Me.UpdateStatusLabel
        AddHandler Me.txtAlergias.TextChanged, AddressOf Me.UpdateAlergiasCounter
        AddHandler Me.txtEnfermedades.TextChanged, AddressOf Me.UpdateEnfermedadesCounter
        AddHandler Me.txtNotas.TextChanged, AddressOf Me.UpdateNotasCounter
        For Each campo As Control In New Control() {Me.txtcodigo, Me.txtnombre, Me.txtIdentificacion, Me.cbEspecie, Me.txtPeso, Me.txtAlzada, Me.txtColor, Me.txtTipoPelo, Me.txtUltimaVisita, Me.txtAtendidoPor, Me.txtAlergias, Me.txtEnfermedades, Me.txtNotas}
            AddHandler campo.Enter, AddressOf Me.ApplyFocusColor
            AddHandler campo.Leave, AddressOf Me.ApplyTextBoxColor
        Next
        For Each foto As PictureBox In New PictureBox() {Me.picFoto_2, Me.picFoto_3, Me.picFoto_4, Me.picFoto_5, Me.picFoto_6}
            AddHandler foto.Click, AddressOf Me.OnPhotoClick
        Next
        AddHandler Me.objpanel_Fotos.ClickBoton, AddressOf Me.ChangePhoto1
        AddHandler Me.picFoto_1.Click, AddressOf Me.OnPhoto1ResetClick
        AddHandler Me.picFoto.Click, AddressOf Me.OnNoOpClick
        AddHandler Me.Load, AddressOf Me.OnFormLoadShowAssemblyName
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
