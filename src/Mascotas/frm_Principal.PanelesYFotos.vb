' Lists a client's pets as touch-panel buttons, shows their photos and writes the pet record back.
' LoadMascotaPanels turns every Mascotas row of _clientCode into a button whose Valor is the row
' ID, and a click on one stores that ID in _currentPetId and reloads the record through LoadPet. A
' chosen photo's path is kept in its picture box's Tag by SelectPhotoFile, and SaveMascota later
' copies those files into the startup folder and saves only their names. SelectPhotoFile applies a
' choice only while both _isLoaded and _canModify are True. Instance keeps one shared form.
Imports Clientes
Imports Data
Imports PanelTactil

Namespace Mascotas
Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when ValidateFields passes and _editMode equals Accion.Insert or
    ''' Accion.Update. For any other mode the list is built but nothing is written, and the function
    ''' returns False.
    ''' </summary>
    Private Function SaveMascota() As Boolean
        SaveMascota = False

        Dim datos As String = ""
        If ValidateFields() = True Then
            ' Each photo copy runs under its own On Error Resume Next. A copy that throws is
            ' skipped, and the next photo is still tried.
            On Error Resume Next
            Dim Foto1 As String = picFoto_1.Tag
            ' Only the file name is kept. A Tag of C:\Fotos\rex.jpg gives rex.jpg, which is copied
            ' to StartupPath\rex.jpg and later saved as that photo's column value.
            Dim Nombre1 As String = System.IO.Path.GetFileName(Foto1)

            FileCopy(Foto1, Application.StartupPath & Constantes.Simbolos.Barra & Nombre1)

            On Error GoTo 0
            On Error Resume Next
            Dim Foto2 As String = picFoto_2.Tag
            Dim Nombre2 As String = System.IO.Path.GetFileName(Foto2)

            FileCopy(Foto2, Application.StartupPath & Constantes.Simbolos.Barra & Nombre2)

            On Error GoTo 0
            On Error Resume Next
            Dim Foto3 As String = picFoto_3.Tag
            Dim Nombre3 As String = System.IO.Path.GetFileName(Foto3)

            FileCopy(Foto3, Application.StartupPath & Constantes.Simbolos.Barra & Nombre3)

            On Error GoTo 0
            On Error Resume Next
            Dim Foto4 As String = picFoto_4.Tag
            Dim Nombre4 As String = System.IO.Path.GetFileName(Foto4)

            FileCopy(Foto4, Application.StartupPath & Constantes.Simbolos.Barra & Nombre4)

            On Error GoTo 0
            On Error Resume Next
            Dim Foto5 As String = picFoto_5.Tag
            Dim Nombre5 As String = System.IO.Path.GetFileName(Foto5)

            FileCopy(Foto5, Application.StartupPath & Constantes.Simbolos.Barra & Nombre5)

            On Error GoTo 0
            On Error Resume Next
            Dim Foto6 As String = picFoto_6.Tag
            Dim Nombre6 As String = System.IO.Path.GetFileName(Foto6)

            FileCopy(Foto6, Application.StartupPath & Constantes.Simbolos.Barra & Nombre6)

            ' From here errors are raised again, so a failure while building the list or writing
            ' the row reaches the caller.
            On Error GoTo 0

            ' Every pair ends with "', ", so the finished list ends in a comma and a space. With
            ' _clientCode 7 the list starts "Codcliente='7', ".
            datos = datos & Constantes.Columnas.Codcliente & Simbolos.IgualComilla & _clientCode & Simbolos.ComillaComa
            ' Each single quote in typed text is doubled, so O'Neil becomes O''Neil and stays
            ' inside its quotes.
            datos = datos & Constantes.Columnas.CentroCodigo & Simbolos.IgualComilla & Replace(txtcodigo.Text, "'", "''") & Simbolos.ComillaComa
            datos = datos & Constantes.Columnas.Nombre & Simbolos.IgualComilla & Replace(txtnombre.Text, "'", "''") & Simbolos.ComillaComa
            datos = datos & Constantes.Columnas.Identificacion & Simbolos.IgualComilla & Replace(txtIdentificacion.Text, "'", "''") & Simbolos.ComillaComa
            datos = datos & Constantes.Columnas.FechaNacimiento & Simbolos.IgualComilla & dpNacimiento.Value.ToShortDateString & Simbolos.ComillaComa
            datos = datos & Constantes.Columnas.Especie & Simbolos.IgualComilla & Replace(cbEspecie.Text, "'", "''") & Simbolos.ComillaComa
            datos = datos & Constantes.Columnas.Peso & Simbolos.IgualComilla & Replace(txtPeso.Text, "'", "''") & Simbolos.ComillaComa
            datos = datos & Constantes.Columnas.Alzada & Simbolos.IgualComilla & Replace(txtAlzada.Text, "'", "''") & Simbolos.ComillaComa
            datos = datos & Constantes.Columnas.Raza & Simbolos.IgualComilla & Replace(cbRaza.Text, "'", "''") & Simbolos.ComillaComa
            datos = datos & Constantes.Columnas.Color & Simbolos.IgualComilla & Replace(txtColor.Text, "'", "''") & Simbolos.ComillaComa
            datos = datos & Constantes.Columnas.Sexo & Simbolos.IgualComilla & Replace(cbSexo.Text, "'", "''") & Simbolos.ComillaComa
            datos = datos & Constantes.Columnas.TipoPel & Simbolos.IgualComilla & Replace(txtTipoPelo.Text, "'", "''") & Simbolos.ComillaComa
            ' The whole Date value is concatenated here. Unlike FechaNacimiento, its text can
            ' therefore include a time part.
            datos = datos & Constantes.Columnas.FechaAlta & Simbolos.IgualComilla & dpFechaAlta.Value & Simbolos.ComillaComa
            datos = datos & Constantes.Columnas.Alergias & Simbolos.IgualComilla & Replace(txtAlergias.Text, "'", "''") & Simbolos.ComillaComa
            datos = datos & Constantes.Columnas.Enfermedades & Simbolos.IgualComilla & Replace(txtEnfermedades.Text, "'", "''") & Simbolos.ComillaComa
            datos = datos & Constantes.Columnas.Notas & Simbolos.IgualComilla & Replace(txtNotas.Text, "'", "''") & Simbolos.ComillaComa
            datos = datos & Constantes.Columnas.Foto & "1" & Simbolos.IgualComilla & Replace(Nombre1, "'", "''") & Simbolos.ComillaComa
            datos = datos & Constantes.Columnas.Foto & "2" & Simbolos.IgualComilla & Replace(Nombre2, "'", "''") & Simbolos.ComillaComa
            datos = datos & Constantes.Columnas.Foto & "3" & Simbolos.IgualComilla & Replace(Nombre3, "'", "''") & Simbolos.ComillaComa
            datos = datos & Constantes.Columnas.Foto & "4" & Simbolos.IgualComilla & Replace(Nombre4, "'", "''") & Simbolos.ComillaComa
            datos = datos & Constantes.Columnas.Foto & "5" & Simbolos.IgualComilla & Replace(Nombre5, "'", "''") & Simbolos.ComillaComa
            datos = datos & Constantes.Columnas.Foto & "6" & Simbolos.IgualComilla & Replace(Nombre6, "'", "''") & Simbolos.ComillaComa
            Select Case _editMode
                Case Constantes.Accion.Insert
                    ' An insert appends one more pair: the text of resource 2135 followed by
                    ' _currentPetId and the closing "', ".
                    datos = datos & StringResources.GetStringAt(2135) & _currentPetId & Simbolos.ComillaComa
                    _database.Insert_BD_Local(Tablas.Mascotas, datos, _migrationValue, _migrationFlag, "")
                    SaveMascota = True
                Case Constantes.Accion.Update
                    ' The row is chosen by an ID filter, so id 42 gives "ID='42'".
                    _database.Update_BD_Local(Tablas.Mascotas, datos, _migrationValue, _migrationFlag, Constantes.Columnas.ID & Simbolos.IgualComilla & _currentPetId, False, "", "", "", -1)
                    SaveMascota = True
            End Select

        End If



    End Function

    ''' <summary>
    ''' Binds the combo to every Razas row, showing Comentario and returning ID. SelectedIndex -1
    ''' leaves nothing selected. If Fill throws, _isLoaded stays False.
    ''' </summary>
    Public Sub CargarComboRazas(ByVal comboBox As ComboBox)
        _isLoaded = False
        Dim dsRazas As New DataSet
        ' Gives "SELECT * FROM Razas".
        Dim cadena As String = SQLSimbolos.Seleccionar & SQLSimbolos.EstrellaCorchetesAbreCierra & SQLSimbolos.De & Constantes.Tablas.Razas
        Dim dataAdapter As New OleDb.OleDbDataAdapter(cadena, _dbConnection)

        dsRazas.Reset()
        dataAdapter.Fill(dsRazas, Constantes.Tablas.Razas)
        comboBox.DataSource = dsRazas.Tables(Constantes.Tablas.Razas)
        comboBox.DisplayMember = Constantes.Columnas.Comentario
        comboBox.ValueMember = Constantes.Columnas.ID
        comboBox.SelectedIndex = -1
        _isLoaded = True

    End Sub

#Region "Cargar listado de Mascotas"
    ''' <summary>
    ''' With the default False the panels are only listed. With True the first pet returned is also
    ''' loaded, or the form is emptied when there is none.
    ''' </summary>
    Private Sub LoadMascotaPanels(Optional ByVal CargarMascota As Boolean = False)
        Dim lista As New List(Of Object)
        ' The value is unquoted, so _clientCode 7 gives "SELECT * FROM Mascotas WHERE
        ' Codcliente=7".
        Dim SQL As String = SQLSimbolos.Seleccionar & SQLSimbolos.Todos & SQLSimbolos.De & Tablas.Mascotas & SQLSimbolos.Donde & Constantes.Columnas.Codcliente & SQLSimbolos.IgualComillas & _clientCode

        Dim dt As DataTableReader = _database.ConsultaBD_DataTableReader(SQL)
        While dt.Read
            ' objpanel_Mascota is reassigned on each row, but every panel is added to lista first.
            ' A null Foto1 becomes "", which CrearObjetoPanel treats as no image. The name serves
            ' as both button text and label.
            objpanel_Mascota = CrearObjetoPanel(dt.Item(Constantes.Columnas.ID), dt.Item(Constantes.Columnas.Nombre), IIf(IsDBNull(dt.Item(Columnas.Foto & "1")), "", dt.Item(Columnas.Foto & "1")), Color.White, Color.Black, Color.White, Color.Black, dt.Item(Constantes.Columnas.Nombre), True)
            objpanel_Mascota.VisibleLabel = True
            objpanel_Mascota.FuenteLabel = New Font("Arial", 9)

            ' A click reaches OnMascotaPanelClick, which reads the Valor set from this row's ID.
            AddHandler objpanel_Mascota.ClickBoton, AddressOf OnMascotaPanelClick
            lista.Add(objpanel_Mascota)
        End While
        dt.Close()

        ' The reader is closed before the panels are shown. A client with no pets gets an empty
        ' list.
        PanelTactilMascotas.MostrarLista(lista)


        If CargarMascota = True Then
            If lista.Count > 0 Then
                ' The ID of the first row returned becomes the current pet before LoadPet runs.
                Me._currentPetId = CType(lista(0), ObjetoPanel).Valor
                LoadPet()
                txtnohaydatos.Visible = False
            Else
                ' With no pets the fields are disabled, and txtnohaydatos is placed where
                ' txtEnfermedades sits.
                DisableFormFields()
                txtnohaydatos.Visible = True
                txtnohaydatos.Location = Me.txtEnfermedades.Location
            End If
        End If
    End Sub

    Private Sub DisableFormFields()
        txtcodigo.Enabled = False
        txtnombre.Enabled = False
        txtIdentificacion.Enabled = False
        dpNacimiento.Enabled = False
        txtPeso.Enabled = False
        txtAlzada.Enabled = False
        txtColor.Enabled = False
        cbSexo.Enabled = False
        cbRaza.Enabled = False
        cbEspecie.Enabled = False
        chkEstado.Enabled = False
        txtTipoPelo.Enabled = False
        dpFechaAlta.Enabled = False
        txtUltimaVisita.Enabled = False
        txtAtendidoPor.Enabled = False
    End Sub

    ''' <summary>
    ''' Enables the same fifteen controls that DisableFormFields turns off, and also hides the
    ''' no-data text.
    ''' </summary>
    Private Sub EnableFormFields()
        txtcodigo.Enabled = True
        txtnombre.Enabled = True
        txtIdentificacion.Enabled = True
        dpNacimiento.Enabled = True
        txtPeso.Enabled = True
        txtAlzada.Enabled = True
        txtColor.Enabled = True
        cbSexo.Enabled = True
        cbRaza.Enabled = True
        cbEspecie.Enabled = True
        chkEstado.Enabled = True
        txtTipoPelo.Enabled = True
        dpFechaAlta.Enabled = True
        txtUltimaVisita.Enabled = True
        txtAtendidoPor.Enabled = True
        txtnohaydatos.Visible = False
    End Sub
#End Region

    ''' <summary>
    ''' Re-reads the current pet's row and collects its non-null Foto1 to Foto6 names in column
    ''' order.
    ''' </summary>
    Private Sub LoadFotosMascota()
        Dim lista As New List(Of Object)
        Dim listaFotos As New List(Of String)
        Dim FotoPrincipal As String = ""
        ' With client 7 and pet 42 this gives "SELECT * FROM Mascotas WHERE Codcliente=7 AND
        ' ID=42".
        Dim SQL As String = SQLSimbolos.Seleccionar & SQLSimbolos.Todos & SQLSimbolos.De & Tablas.Mascotas & SQLSimbolos.Donde & Constantes.Columnas.Codcliente & SQLSimbolos.IgualComillas & _clientCode & SQLSimbolos.Y & Constantes.Columnas.ID & SQLSimbolos.IgualComillas & _currentPetId

        Dim dt As DataTableReader = _database.ConsultaBD_DataTableReader(SQL)
        If dt.Read Then
            If Not IsDBNull(dt.Item(Constantes.Columnas.Foto & "1")) Then
                listaFotos.Add(dt.Item(Constantes.Columnas.Foto & "1"))
            End If
            If Not IsDBNull(dt.Item(Constantes.Columnas.Foto & "2")) Then
                listaFotos.Add(dt.Item(Constantes.Columnas.Foto & "2"))
            End If
            If Not IsDBNull(dt.Item(Constantes.Columnas.Foto & "3")) Then
                listaFotos.Add(dt.Item(Constantes.Columnas.Foto & "3"))
            End If
            If Not IsDBNull(dt.Item(Constantes.Columnas.Foto & "4")) Then
                listaFotos.Add(dt.Item(Constantes.Columnas.Foto & "4"))
            End If
            If Not IsDBNull(dt.Item(Constantes.Columnas.Foto & "5")) Then
                listaFotos.Add(dt.Item(Constantes.Columnas.Foto & "5"))
            End If
            If Not IsDBNull(dt.Item(Constantes.Columnas.Foto & "6")) Then
                listaFotos.Add(dt.Item(Constantes.Columnas.Foto & "6"))
            End If

            FotoPrincipal = IIf(IsDBNull(dt.Item(Constantes.Columnas.Nombre)), "", dt.Item(Constantes.Columnas.Nombre))
        End If
        dt.Close()
        ' Label27 stays visible only if no collected name is non-empty.
        Label27.Visible = True
        For Each Foto As String In listaFotos
            If Foto.Length > 0 Then
                Label27.Visible = False
                ' Each non-empty name overwrites the Tag and, if the file exists in the startup
                ' folder, the image. With Foto1 rex.jpg, Foto2 empty and Foto3 luna.jpg, both
                ' present, picFoto ends with luna.jpg.
                Me.picFoto.Tag = Foto
                If (System.IO.File.Exists(Application.StartupPath & Simbolos.Barra & Foto)) Then
                    Dim RutaFotoPrincipal As String = Application.StartupPath & Simbolos.Barra & Foto
                    Me.picFoto.Load(RutaFotoPrincipal)
                    Me.picFoto.Visible = True
                End If
            End If
        Next
        Me.PanelTactilFotos.BackColor = _colorizer.ObtenerColor_Resalto
        Me.PanelTactilFotos.MostrarLista(lista)

    End Sub

    ''' <summary>
    ''' Matches the panel click signature and opens the picker for photo 1.
    ''' </summary>
    Private Sub ChangePhoto1(sender As Object, e As ObjetoPanel)
        SelectPhotoFile(picFoto_1)
    End Sub

    ''' <summary>
    ''' A panel without a Valor is ignored. Fields are cleared while _isLoaded is False, and LoadPet
    ''' then sets its own flag around filling.
    ''' </summary>
    Private Sub OnMascotaPanelClick(sender As Object, e As ObjetoPanel)
        If e.Valor IsNot Nothing Then
            _currentPetId = e.Valor
            _isLoaded = False
            ClearFields()
            _isLoaded = True
            LoadPet()
        End If
    End Sub

    ''' <summary>
    ''' Empty colours fall back to defaults: transparent button, black text and black frame. An
    ''' image is used only if the file exists under the startup folder.
    ''' </summary>
    Public Function CrearObjetoPanel(ByVal Valor As Object, ByVal TextoBoton As String, ByVal imagen As String, ByVal ColorMarcoBoton As Color, ByVal ColorLetra As Color, ByVal ColorBoton As Color, ByVal colorletralabel As Color, Optional ByVal textolabel As String = "", Optional ByVal visibleLabel As Boolean = False) As ObjetoPanel
        Dim objeto As New ObjetoPanel
        objeto.VisibleLabel = visibleLabel
        If imagen.Length > 0 Then
            If System.IO.File.Exists(Application.StartupPath & Simbolos.Barra & imagen) Then
                Dim RutaImagen As String = Application.StartupPath & Simbolos.Barra & imagen
                ' The image is copied into a new Bitmap and the loaded one disposed, so the file
                ' is released once the Using block ends.
                Using archivo As Image = Image.FromFile(RutaImagen)
                    objeto.ImagenPictureBox = New Bitmap(archivo)
                End Using
                objeto.MostrarImagen = True
            End If
        End If
        If ColorBoton.IsEmpty Then
            objeto.ColorBoton = Color.Transparent
        Else
            objeto.ColorBoton = ColorBoton
        End If
        objeto.AlineacionTextoLabel = ContentAlignment.MiddleCenter
        If ColorLetra.IsEmpty Then
            objeto.ColorLetraLabel = Color.Black
        Else
            objeto.ColorLetraLabel = ColorLetra
        End If
        ' Copies the label colour before the next lines replace it, so button text keeps
        ' ColorLetra. LoadMascotaPanels' White, Black, White, Black gives a white frame and
        ' button, with black text on both.
        objeto.ColorLetraBoton = objeto.ColorLetraLabel
        objeto.ModoTamañoImagenPictureBox = PictureBoxSizeMode.StretchImage
        If ColorMarcoBoton.IsEmpty Then
            objeto.ColorMarcoBoton = Color.Black
        Else
            objeto.ColorMarcoBoton = ColorMarcoBoton
        End If
        objeto.TextoLabel = textolabel
        ' Font family comes from resource 2454, at size 8.
        objeto.FuenteTextoBoton = New Font(StringResources.GetStringAt(2454), 8, FontStyle.Regular)
        objeto.ColorLetraLabel = colorletralabel
        objeto.TextoBoton = TextoBoton
        objeto.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        objeto.Valor = Valor
        Return objeto
    End Function

    ''' <summary>
    ''' The sender is converted to PictureBox, so this handler fits only picture boxes.
    ''' </summary>
    Private Sub OnPhotoClick(sender As Object, e As EventArgs)
        SelectPhotoFile(sender)
    End Sub

    ''' <summary>
    ''' The dialog always opens, but the chosen file is dropped unless _canModify and _isLoaded are
    ''' both True. The Tag is set before Load, so if Load throws, the Tag already holds the new path
    ''' and ModoCambios is not called.
    ''' </summary>
    Private Sub SelectPhotoFile(ByRef pic As PictureBox)
        Dim dialogo As New OpenFileDialog
        dialogo.Title = StringResources.GetStringAt(2465)
        dialogo.InitialDirectory = Application.StartupPath
        dialogo.Filter = StringResources.GetStringAt(2502)
        dialogo.FilterIndex = 1
        dialogo.RestoreDirectory = True
        If dialogo.ShowDialog() = DialogResult.OK Then
            Dim ruta As String = dialogo.FileName
            If ruta.Length > 0 Then
                If _canModify Then
                    If _isLoaded Then
                        pic.Tag = ruta
                        pic.Load(ruta)
                        ModoCambios()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens a non-modal window, so each click creates another history window.
    ''' </summary>
    Private Sub OnHistorialClick(sender As Object, e As EventArgs)
        Dim historial As New frmHistorial(_dbConnection, _dbServer, _dbPath, _resizer, _languageCode, _migrationValue, _migrationFlag, _latestRecordCode, _clientCode)
        historial.Show()
    End Sub

    ''' <summary>
    ''' Forces _canModify on and sets the mode whose OnAcceptClick branch runs SaveRecord. fm_boton
    ''' is moved to the top-left corner and shown, and that branch hides it again.
    ''' </summary>
    Private Sub OnDeleteClick(sender As Object, e As EventArgs)
        _canModify = True
        lblMensajeEliminar.Visible = True
        _editMode = Acciones.ACCION_GUARDAR

        fm_boton.Top = 0
        fm_boton.Left = 0
        fm_boton.Visible = True



    End Sub

#Region "Mostrar Foto en el picturebox"


    ''' <summary>
    ''' Clicking Label27 picks photo 1 and mirrors it into picFoto. If the dialog is cancelled,
    ''' picFoto reloads whatever path picFoto_1's Tag already held.
    ''' </summary>
    Private Sub OnPhoto1Click(sender As Object, e As EventArgs) Handles Label27.Click
        SelectPhotoFile(picFoto_1)
        If Me.picFoto_1.Tag IsNot Nothing Then
            If Me.picFoto_1.Tag.ToString.Length > 0 Then
                picFoto.Tag = picFoto_1.Tag
                Me.picFoto.Load(picFoto.Tag)
                Me.picFoto.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clearing _editMode first means a following OnAcceptClick matches none of its cases.
    ''' </summary>
    Private Sub OnPhoto1ResetClick(sender As Object, e As EventArgs)
        _editMode = ""
        SelectPhotoFile(picFoto_1)
        If Me.picFoto_1.Tag IsNot Nothing Then
            If Me.picFoto_1.Tag.ToString.Length > 0 Then
                picFoto.Tag = picFoto_1.Tag
                Me.picFoto.Load(picFoto.Tag)
                Me.picFoto.Visible = True
            End If
        End If
    End Sub

    Private Sub OnNoOpClick(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Shows the executing assembly's name in lblDll.
    ''' </summary>
    Private Sub OnFormLoadShowAssemblyName(sender As Object, e As EventArgs)
        lblDll.Text = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name
        lblDll.Visible = True
    End Sub

#End Region

    ''' <summary>
    ''' Only the first call builds the form. Later calls ignore their arguments and just activate
    ''' it, so a different codCliente does not change the client shown.
    ''' </summary>
    Public Shared ReadOnly Property Instance(ByVal conexion As OleDb.OleDbConnection, ByVal disco As String, ByVal proc As String, ByVal tamaño As Utilidades.Redimensionar, ByVal idiomaTrad As String, ByVal codCliente As Long, ByVal codMascota As Long) As frm_Principal
        Get
            If _activeInstance Is Nothing Then
                _activeInstance = New frm_Principal(conexion, disco, proc, tamaño, idiomaTrad, codCliente, codMascota)
            Else
                _activeInstance.Activate()
            End If
            Return _activeInstance
        End Get
    End Property

End Class
End Namespace
