' Shows one client's pet record and lets it be added, changed or saved. LoadPet reads a single
' Mascota row chosen by _clientCode and _currentPetId, so both must be set before it runs. It
' copies the row into the controls, putting defaults in place of nulls, and loads up to six photo
' files from a Mascotas folder under the startup path. OnAcceptClick branches on _editMode: the
' add and modify cases first look for another pet with the same code and save only when none is
' found, while the save case runs a stored command and then reloads the record through LoadPet.
Imports Utilidades
Imports Clientes
Imports Data

Namespace Mascotas
Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region " Declaraciones de variables locales "
    ' Identificador del cliente

    ' Identificador de la mascota

    ' Acción que se está realizando

    ' Indica que se está actualizando la ficha

    ' Indica si el usuario está admitido para modificar los datos de la ficha

    ' Encapsula el formulario con la capacidad de conectar con la B.D.

    ' Permite controlar la seguridad del formulario

#End Region

#Region " Declaraciones de controles "
#End Region

#Region " Funciones del formulario "

    ' Consulta los datos de la mascota en la B.D.
    Private Sub LoadPet()
        ' An id of -1 or lower means no pet is selected, so the controls are cleared instead of
        ' queried; _isLoaded is not touched on that path.
        If _currentPetId > -1 Then
            ' _isLoaded stays False while the controls are being filled and is set back to True
            ' only after the reader is closed.
            _isLoaded = False
            ' Filtering on both the client and the pet id means a row for a matching pet id under
            ' another client is not returned.
            Dim cadenasql As String = "SELECT id_mascota, nombre, identificacion, fechanac, especie, " _
                & "raza, peso, alzada, pelocolor, tipopelo, sexo, oropel, fechaalta, alergias, " _
                & "enfermedades, notas, foto1, foto2, foto3, foto4, foto5, foto6 FROM Mascota " _
                & "WHERE id_cliente=" & _clientCode & " AND Id_mascota=" & _currentPetId
            Dim reader As DataTableReader = _database.ConsultaBD_DataTableReader(cadenasql)

            ' When no row matches, the controls keep whatever values they already had, and
            ' _isLoaded still ends up True.
            If reader.Read Then
                ' A null id shows "Auto" in the code box; IIf evaluates both of its branches
                ' before choosing one.
                txtcodigo.Text = IIf(IsDBNull(reader("id_mascota")), "Auto", reader("id_mascota"))
                txtnombre.Text = IIf(IsDBNull(reader("Nombre")), "", reader("Nombre"))
                txtIdentificacion.Text = IIf(IsDBNull(reader("identificacion")), "", reader("identificacion"))
                ' A null date falls back to today's short date string, which CDate parses back, so
                ' the time part is dropped; a null fechanac becomes today at midnight.
                dpNacimiento.Value = CDate(IIf(IsDBNull(reader("fechanac")), Date.Now.ToShortDateString, reader("fechanac")))
                cbEspecie.Text = IIf(IsDBNull(reader("especie")), "", reader("especie"))
                cbRaza.Text = IIf(IsDBNull(reader("Raza")), "", reader("Raza"))
                txtPeso.Text = IIf(IsDBNull(reader("peso")), "", reader("peso"))
                txtAlzada.Text = IIf(IsDBNull(reader("alzada")), "", reader("alzada"))
                txtColor.Text = IIf(IsDBNull(reader("pelocolor")), "", reader("pelocolor"))
                cbSexo.Text = IIf(IsDBNull(reader("Sexo")), "", reader("Sexo"))
                txtTipoPelo.Text = IIf(IsDBNull(reader("tipopelo")), "", reader("tipopelo"))
                dpFechaAlta.Value = CDate(IIf(IsDBNull(reader("fechaalta")), Date.Now.ToShortDateString, reader("fechaalta")))
                txtAlergias.Text = IIf(IsDBNull(reader("alergias")), "", reader("alergias"))
                txtEnfermedades.Text = IIf(IsDBNull(reader("enfermedades")), "", reader("enfermedades"))
                txtNotas.Text = IIf(IsDBNull(reader("notas")), "", reader("notas"))
                ' The main picture is cleared together with picFoto_1 because both display foto1.
                picFoto.Image = Nothing
                picFoto.Tag = ""
                picFoto_1.Image = Nothing
                picFoto_1.Tag = ""
                If Not IsDBNull(reader("foto1")) Then
                    ' An empty file name counts as no photo, the same as a null.
                    If reader("foto1").ToString.Length > 0 Then
                        ' Carga sólo si haciendo la carga no se genero ningún error
                        On Error Resume Next
                        ' Under On Error Resume Next, a failing Load is skipped and the next lines
                        ' still run, so the Tag is set whether or not the image appeared.
                        picFoto.Load(Windows.Forms.Application.StartupPath & "\Mascotas\" & reader("foto1").ToString)
                        picFoto.Tag = 1
                        picFoto_1.Load(Windows.Forms.Application.StartupPath & "\Mascotas\" & reader("foto1").ToString)
                        ' The Tag holds the full path; with the startup path C:\App and foto1
                        ' rex.jpg it becomes C:\App\Mascotas\rex.jpg.
                        picFoto_1.Tag = Windows.Forms.Application.StartupPath & "\Mascotas\" & reader("foto1").ToString
                        ' Restores normal error handling, so errors after this point are raised
                        ' again instead of skipped.
                        On Error GoTo 0
                    End If
                End If
                ' Photos 2 to 6 follow the same pattern, and each box is cleared first so that an
                ' image left from a previous pet does not remain.
                picFoto_2.Image = Nothing
                picFoto_2.Tag = ""
                If Not IsDBNull(reader("foto2")) Then
                    If reader("foto2").ToString.Length > 0 Then
                        ' Carga sólo si haciendo la carga no se genero ningún error
                        On Error Resume Next
                        picFoto_2.Load(Windows.Forms.Application.StartupPath & "\Mascotas\" & reader("foto2").ToString)
                        picFoto_2.Tag = Windows.Forms.Application.StartupPath & "\Mascotas\" & reader("foto2").ToString
                        On Error GoTo 0
                    End If
                End If
                picFoto_3.Image = Nothing
                picFoto_3.Tag = ""
                If Not IsDBNull(reader("foto3")) Then
                    If reader("foto3").ToString.Length > 0 Then
                        ' Carga sólo si haciendo la carga no se genero ningún error
                        On Error Resume Next
                        picFoto_3.Load(Windows.Forms.Application.StartupPath & "\Mascotas\" & reader("foto3").ToString)
                        picFoto_3.Tag = Windows.Forms.Application.StartupPath & "\Mascotas\" & reader("foto3").ToString
                        On Error GoTo 0
                    End If
                End If
                picFoto_4.Image = Nothing
                picFoto_4.Tag = ""
                If Not IsDBNull(reader("foto4")) Then
                    If reader("foto4").ToString.Length > 0 Then
                        ' Carga sólo si haciendo la carga no se genero ningún error
                        On Error Resume Next
                        picFoto_4.Load(Windows.Forms.Application.StartupPath & "\Mascotas\" & reader("foto4").ToString)
                        picFoto_4.Tag = Windows.Forms.Application.StartupPath & "\Mascotas\" & reader("foto4").ToString
                        On Error GoTo 0
                    End If
                End If
                picFoto_5.Image = Nothing
                picFoto_5.Tag = ""
                If Not IsDBNull(reader("foto5")) Then
                    If reader("foto5").ToString.Length > 0 Then
                        ' Carga sólo si haciendo la carga no se genero ningún error
                        On Error Resume Next
                        picFoto_5.Load(Windows.Forms.Application.StartupPath & "\Mascotas\" & reader("foto5").ToString)
                        picFoto_5.Tag = Windows.Forms.Application.StartupPath & "\Mascotas\" & reader("foto5").ToString
                        On Error GoTo 0
                    End If
                End If
                picFoto_6.Image = Nothing
                picFoto_6.Tag = ""
                If Not IsDBNull(reader("foto6")) Then
                    If reader("foto6").ToString.Length > 0 Then
                        ' Carga sólo si haciendo la carga no se genero ningún error
                        On Error Resume Next
                        picFoto_6.Load(Windows.Forms.Application.StartupPath & "\Mascotas\" & reader("foto6").ToString)
                        picFoto_6.Tag = Windows.Forms.Application.StartupPath & "\Mascotas\" & reader("foto6").ToString
                        On Error GoTo 0
                    End If
                End If
                ' Runs only when a row was read, after all six picture boxes have been set.
                LoadFotosMascota()
            End If
            ' The reader is closed whether or not a row was found.
            reader.Close()
            _isLoaded = True
        Else
            ' Called only when no pet is selected.
            ClearFields()
        End If
    End Sub

    Private Sub OnAcceptClick(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Primero se comprueba que no exista otra Mascota con el mismo código
        Dim existe As Long = DatabaseUtils.LookupLongValue(_database, txtcodigo.Text, _currentPetId)

        ' _editMode is compared with the Acciones constants; any other value makes the click do
        ' nothing.
        Select Case _editMode
            Case Acciones.ACCION_MODIFICAR
                ' LookupLongValue is given the typed code and the current pet id; the code treats
                ' -1 as no other pet using that code.
                If existe = -1 Then ' NO existe otra Mascota con el mismo código
                    ' The view is reset only when SaveMascota returns True; on False the form
                    ' stays as it is.
                    If SaveMascota() Then
                        ResetView()
                        ' Comprueba las restricciones del formulario en la carga 
                        ' con la posible modificación del grado de seguridad 
                        ' cuando en una ventana de detalle se sale con opción a modificar sin cerrar el programa 
                        _canModify = _colorizer.ObtenerRestriccionModificar(Me.Name)
                    End If
                Else
                    ' Any value other than -1 is passed as an id to GetDescriptionById to name the
                    ' pet that already uses the code, after the MENSAJEACCION prefix.
                    MsgBox(MENSAJEACCION & DatabaseUtils.GetDescriptionById(_database, existe), MsgBoxStyle.Information, NOMBRE_APP)
                End If
            Case Acciones.ACCION_AGREGAR
                If existe = -1 Then ' NO existe otra Mascota con el mismo código
                    ' Unlike the modify case, adding does not re-read the modify restriction after
                    ' saving.
                    If SaveMascota() Then ResetView()
                Else
                    MsgBox(MENSAJEACCION & DatabaseUtils.GetDescriptionById(_database, existe), MsgBoxStyle.Information, NOMBRE_APP)
                End If
            ' This case runs no code check and no field validation; after saving it hides the
            ' button panel, calls LoadMascotaPanels(True) and then re-reads the record so the form
            ' shows what is stored.
            Case Acciones.ACCION_GUARDAR
                SaveRecord()
                fm_boton.Visible = False
                LoadMascotaPanels(True)
                LoadPet()
        End Select

    End Sub

    Private Sub SaveRecord()
        ' Guarda o actualiza los datos de la Mascota mediante una transacción
        Dim sql As String = "GUR_MASCOTA " & _currentPetId

        ' The command text is the procedure name followed by the id, so id 42 gives "GUR_MASCOTA
        ' 42"; no result is checked.
        _database.GrabacionBD(sql)

    End Sub

    Private Function ValidateFields() As Boolean
        ' Checks run in order (code, name, species, breed), and the first empty one shows its
        ' message, takes focus and returns False, so each call shows at most one message.
        If txtcodigo.Text.Length = 0 Then
            MsgBox("ERR-101: Es necesario un código para guardar el registro", MsgBoxStyle.Information, NOMBRE_APP)
            txtcodigo.Focus()
            Return (False)
        End If

        ' Only a length of zero fails, so a name made only of spaces, such as " " with length 1,
        ' passes.
        If txtnombre.Text.Length = 0 Then
            MsgBox("ERR-104: Es necesario un nombre para guardar el registro", MsgBoxStyle.Information, NOMBRE_APP)
            txtnombre.Focus()
            Return (False)
        End If

        If cbEspecie.Text.Length = 0 Then
            MsgBox("ERR-105: Es necesaria una dirección para guardar el registro", MsgBoxStyle.Information, NOMBRE_APP)
            cbEspecie.Focus()
            Return (False)
        End If

        If cbRaza.Text.Length = 0 Then
            MsgBox("ERR-106: Es necesaria una dirección para guardar el registro", MsgBoxStyle.Information, NOMBRE_APP)
            cbRaza.Focus()
            Return (False)
        End If

        ' Reached only when all four fields hold at least one character.
        Return (True)
    End Function


#End Region

End Class
End Namespace
