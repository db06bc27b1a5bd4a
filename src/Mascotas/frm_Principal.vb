' Drives a pet-record form that shows one pet, its owner's contact details and photos. A
' constructor stores the connection, paths and the client and pet codes, then hands off to
' lanzarPrincipal. The Load handler reads migration settings, clears the fields, fills the breed
' list, loads the owner and builds the panels; it keeps _isLoaded False throughout so programmatic
' field changes are not treated as user edits. After that, the change handlers call ModoCambios
' only when both _canModify and _isLoaded are True; ModoCambios shows the button panel and records
' an edit mode in _editMode, which AddPetRecord and ClearFields also set.
Namespace Mascotas
Partial Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set only by CargarDatosMigracion: True with _migrationValue filled when the migration column
    ''' holds one of two accepted values, otherwise False with an empty value.
    ''' </summary>
    Private _migrationFlag As Boolean = False
    Private _migrationValue As String = ""
    Private _focusColor As Color
    Private _textBoxColor As Color
    ''' <summary>
    ''' Owner whose contact data LoadOwnerData reads; -1 until a constructor assigns it, and the
    ''' parameterless constructor uses 1.
    ''' </summary>
    Private _clientCode As Long = -1L
    Private _currentPetId As Long = -1L
    ''' <summary>
    ''' Pending edit kind: empty after ClearFields, set by AddPetRecord for a new record, or set by
    ''' ModoCambios when still empty.
    ''' </summary>
    Private _editMode As String
    ''' <summary>
    ''' Filled from the first row returned by CargarDatosIniciales; stays -1 when no row comes back.
    ''' </summary>
    Private _latestRecordCode As Long = -1L
    Friend WithEvents objpanel_Mascota As PanelTactil.ObjetoPanel
    Friend WithEvents objpanel_Fotos As PanelTactil.ObjetoPanel
    ''' <summary>
    ''' False while the form fills its own fields, so the change handlers do not flag edits that
    ''' come from loading.
    ''' </summary>
    Private _isLoaded As Boolean
    ''' <summary>
    ''' Gates the change handlers together with _isLoaded; OnCancelClick sets it from the
    ''' colorizer's restriction for this form, and AddPetRecord sets it to True.
    ''' </summary>
    Private _canModify As Boolean
    Private _appUtilities As Utilidades.Utilidades1
    Private _dbConnection As System.Data.OleDb.OleDbConnection
    Private _database As Utilidades.ConexionBD
    Private _resizer As Utilidades.Redimensionar
    Private _colorizer As Utilidades.Colorear
    Private _initialVariables As Utilidades.VariablesIniciales = New Utilidades.VariablesIniciales()
    Private _dbServer As String
    Private _dbPath As String
    Private _languageCode As String
    Private _diskProcessor As String
    Private _databaseName As String
    ''' <summary>
    ''' Shared across instances and cleared to Nothing when the form closes.
    ''' </summary>
    Private Shared _activeInstance As frm_Principal

    Friend WithEvents fm_boton As System.Windows.Forms.Panel
    Friend WithEvents frHijo As System.Windows.Forms.Panel
    Friend WithEvents txtcodigo As System.Windows.Forms.TextBox
    Friend WithEvents lblCodigo As System.Windows.Forms.Label
    Friend WithEvents picFoto As System.Windows.Forms.PictureBox
    Friend WithEvents dpFechaAlta As System.Windows.Forms.DateTimePicker
    Friend WithEvents cbSexo As System.Windows.Forms.ComboBox
    Friend WithEvents dpNacimiento As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtUltimaVisita As System.Windows.Forms.TextBox
    Friend WithEvents txtAtendidoPor As System.Windows.Forms.TextBox
    Friend WithEvents txtnombre As System.Windows.Forms.TextBox
    Friend WithEvents lblMensajeEliminar As System.Windows.Forms.Label
    Friend WithEvents frDatosDueno As System.Windows.Forms.GroupBox
    Friend WithEvents txtCliente_DNI As System.Windows.Forms.TextBox
    Friend WithEvents txtCliente_Fijo As System.Windows.Forms.TextBox
    Friend WithEvents txtCliente_CP As System.Windows.Forms.TextBox
    Friend WithEvents txtCliente_Provincia As System.Windows.Forms.TextBox
    Friend WithEvents txtCliente_Poblacion As System.Windows.Forms.TextBox
    Friend WithEvents txtCliente_Direccion As System.Windows.Forms.TextBox
    Friend WithEvents txtCliente_Email As System.Windows.Forms.TextBox
    Friend WithEvents txtCliente_Movil As System.Windows.Forms.TextBox
    Friend WithEvents txtCliente_Apellidos As System.Windows.Forms.TextBox
    Friend WithEvents txtCliente_Nombre As System.Windows.Forms.TextBox
    Friend WithEvents txtIdentificacion As System.Windows.Forms.TextBox
    Friend WithEvents txtTipoPelo As System.Windows.Forms.TextBox
    Friend WithEvents txtColor As System.Windows.Forms.TextBox
    Friend WithEvents cbRaza As System.Windows.Forms.ComboBox
    Friend WithEvents txtAlzada As System.Windows.Forms.TextBox
    Friend WithEvents txtPeso As System.Windows.Forms.TextBox
    Friend WithEvents txtAlergias As System.Windows.Forms.TextBox
    Friend WithEvents txtEnfermedades As System.Windows.Forms.TextBox
    Friend WithEvents txtNotas As System.Windows.Forms.TextBox
    Friend WithEvents picFoto_6 As System.Windows.Forms.PictureBox
    Friend WithEvents picFoto_3 As System.Windows.Forms.PictureBox
    Friend WithEvents picFoto_5 As System.Windows.Forms.PictureBox
    Friend WithEvents picFoto_2 As System.Windows.Forms.PictureBox
    Friend WithEvents picFoto_4 As System.Windows.Forms.PictureBox
    Friend WithEvents picFoto_1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblAlergias As System.Windows.Forms.Label
    Friend WithEvents lblEnfermedades As System.Windows.Forms.Label
    Friend WithEvents lblNotas As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkEstado As System.Windows.Forms.CheckBox

    Friend WithEvents PanelTactilFotos As PanelTactil.PanelTactil

    ''' <summary>
    ''' Takes an existing connection and sizing object and assigns every field before
    ''' obtenerNombreBD and lanzarPrincipal run; unlike the parameterless constructor, it does not
    ''' call ApplyLanguage.
    ''' </summary>
    Public Sub New(ByVal conexion As System.Data.OleDb.OleDbConnection, ByVal disco As String, ByVal proc As String, ByVal tamaño As Utilidades.Redimensionar, ByVal idiomaTrad As String, ByVal codCliente As Long, ByVal codMascota As Long)
        InitializeComponent()
        _clientCode = codCliente
        _currentPetId = codMascota
        _dbConnection = conexion
        _database = New Utilidades.ConexionBD(_dbConnection)
        _dbServer = disco
        _dbPath = proc
        _resizer = tamaño
        _languageCode = idiomaTrad
        ' Server and path joined with no separator, e.g. "S" + "P" gives "SP";
        ' CargarDatosIniciales inserts this into its query text.
        _diskProcessor = _dbServer + _dbPath
        _databaseName = obtenerNombreBD()
        lanzarPrincipal()
    End Sub

    ''' <summary>
    ''' Standalone start-up: opens its own connection, uses client 1 and no pet (-1), and builds its
    ''' own Redimensionar before launching.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ObtenerDisco_Procesador(_dbServer, _dbPath)
        _clientCode = 1L
        _currentPetId = -1L
        _diskProcessor = _dbServer + _dbPath
        _database = Utilidades.ConexionBD.AbrirConexion()
        ' The OleDb connection is taken from the ConexionBD just opened, so both fields refer to
        ' the same connection object.
        _dbConnection = _database._conexion
        _databaseName = obtenerNombreBD()
        _resizer = New Utilidades.Redimensionar(_dbConnection, _dbServer, _dbPath)
        lanzarPrincipal()
        ApplyLanguage()
    End Sub

    Public Sub CargarDatosIniciales()
        Dim reader As System.Data.DataTableReader = _database.ConsultaBD_DataTableReader(Data.StringResources.GetStringAt(140) + _diskProcessor + Data.StringResources.GetStringAt(265))
        ' Only the first row is used; with no rows the previous code (-1 by default) is kept.
        If reader.Read() Then _latestRecordCode = reader(Data.StringResources.GetStringAt(268))
    End Sub

    ''' <summary>
    ''' Both fields are reset first, so a missing row, a null column or an unrecognised value all
    ''' leave the flag False and the value empty.
    ''' </summary>
    Public Sub CargarDatosMigracion()
        _migrationValue = ""
        _migrationFlag = False
        Dim reader As System.Data.DataTableReader = _database.ConsultaBD_DataTableReader(Data.StringResources.GetStringAt(285))
        If reader.Read() Then
            If IsDBNull(reader(Data.StringResources.GetStringAt(378))) Then
                _migrationFlag = False
                _migrationValue = ""
            Else
                ' The two checks below are separate Ifs rather than ElseIf, so an empty value
                ' falls through them; it cannot match the comparison values unless those are empty
                ' too.
                If reader(Data.StringResources.GetStringAt(378)) = "" Then
                    _migrationFlag = False
                    _migrationValue = ""
                End If
                ' Either of the two accepted values sets the flag and copies the companion column
                ' as a string.
                If reader(Data.StringResources.GetStringAt(378)) = Data.StringResources.GetStringAt(401) Then
                    _migrationFlag = True
                    _migrationValue = reader(Data.StringResources.GetStringAt(404))
                End If
                If reader(Data.StringResources.GetStringAt(378)) = Data.StringResources.GetStringAt(429) Then
                    _migrationFlag = True
                    _migrationValue = reader(Data.StringResources.GetStringAt(404))
                End If
            End If
        End If
    End Sub

    Private Sub OnExitClick(ByVal sender As Object, ByVal e As EventArgs)
        Close()
    End Sub

    Private Sub ClearActiveInstance(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        _activeInstance = Nothing
    End Sub

    ''' <summary>
    ''' Order matters: _isLoaded is cleared before any field is filled and set True only at the end,
    ''' so ClearFields, the breed list, the owner data and the panels never trigger ModoCambios.
    ''' </summary>
    Private Sub InitializeForm(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        CargarDatosMigracion()
        frDatosDueno.BackColor = frHijo.BackColor
        frDatosDueno.ForeColor = lblCodigo.ForeColor
        ' Colours come from _colorizer and are applied later by ApplyFocusColor and
        ' ApplyTextBoxColor.
        _textBoxColor = _colorizer.ObtenercolorTextBox
        _focusColor = _colorizer.ObtenerColor_Foco
        _isLoaded = False
        ClearFields()
        CargarComboRazas(cbRaza)
        LoadOwnerData()
        LoadMascotaPanels(True)
        _isLoaded = True
    End Sub

    ''' <summary>
    ''' Late-bound through CallByName, so it works for any sender control exposing the named
    ''' property and method, whatever its type; a sender without them fails at run time.
    ''' </summary>
    Private Sub ApplyFocusColor(ByVal sender As Object, ByVal e As EventArgs)
        CallByName(sender, Data.StringResources.GetStringAt(432), CallType.Let, _focusColor)
        CallByName(sender, Data.StringResources.GetStringAt(451), CallType.Method)
    End Sub

    Private Sub ApplyTextBoxColor(ByVal sender As Object, ByVal e As EventArgs)
        CallByName(sender, Data.StringResources.GetStringAt(432), CallType.Let, _textBoxColor)
    End Sub

    ''' <summary>
    ''' Remaining characters are MaxLength minus current length, e.g. a MaxLength of 500 with 120
    ''' characters typed shows 380.
    ''' </summary>
    Private Sub UpdateAlergiasCounter(ByVal sender As Object, ByVal e As EventArgs)
        lblAlergias.Text = CStr(txtAlergias.MaxLength - txtAlergias.Text.Length)
        If _canModify Then
            If _isLoaded Then ModoCambios()
        End If
    End Sub

    Private Sub UpdateEnfermedadesCounter(ByVal sender As Object, ByVal e As EventArgs)
        lblEnfermedades.Text = CStr(txtEnfermedades.MaxLength - txtEnfermedades.Text.Length)
        If _canModify Then
            If _isLoaded Then ModoCambios()
        End If
    End Sub

    Private Sub UpdateNotasCounter(ByVal sender As Object, ByVal e As EventArgs)
        lblNotas.Text = CStr(txtNotas.MaxLength - txtNotas.Text.Length)
        If _canModify Then
            If _isLoaded Then ModoCambios()
        End If
    End Sub

    ''' <summary>
    ''' The query is built by appending the client code to a resource string; only the first
    ''' returned row is read.
    ''' </summary>
    Private Sub LoadOwnerData()
        Dim query As String = Data.StringResources.GetStringAt(470) + CStr(_clientCode)
        Dim reader As System.Data.DataTableReader = _database.ConsultaBD_DataTableReader(query)
        If reader.Read() Then
            ' Each null column becomes an empty string; IIf evaluates both branches, so the column
            ' is read even when it is null.
            txtCliente_Nombre.Text = IIf(IsDBNull(reader(Data.StringResources.GetStringAt(668))), "", reader(Data.StringResources.GetStringAt(668)))
            txtCliente_Apellidos.Text = IIf(IsDBNull(reader(Data.StringResources.GetStringAt(681))), "", reader(Data.StringResources.GetStringAt(681)))
            txtCliente_DNI.Text = IIf(IsDBNull(reader(Data.StringResources.GetStringAt(700))), "", reader(Data.StringResources.GetStringAt(700)))
            txtCliente_Movil.Text = IIf(IsDBNull(reader(Data.StringResources.GetStringAt(707))), "", reader(Data.StringResources.GetStringAt(707)))
            txtCliente_Fijo.Text = IIf(IsDBNull(reader(Data.StringResources.GetStringAt(726))), "", reader(Data.StringResources.GetStringAt(726)))
            txtCliente_Email.Text = IIf(IsDBNull(reader(Data.StringResources.GetStringAt(745))), "", reader(Data.StringResources.GetStringAt(745)))
            txtCliente_Direccion.Text = IIf(IsDBNull(reader(Data.StringResources.GetStringAt(756))), "", reader(Data.StringResources.GetStringAt(756)))
            txtCliente_Poblacion.Text = IIf(IsDBNull(reader(Data.StringResources.GetStringAt(775))), "", reader(Data.StringResources.GetStringAt(775)))
            txtCliente_Provincia.Text = IIf(IsDBNull(reader(Data.StringResources.GetStringAt(794))), "", reader(Data.StringResources.GetStringAt(794)))
            txtCliente_CP.Text = IIf(IsDBNull(reader(Data.StringResources.GetStringAt(813))), "", reader(Data.StringResources.GetStringAt(813)))
        End If
        reader.Close()
    End Sub

    ''' <summary>
    ''' The fields are enabled and a new record is prepared only when ComprobarLimiteItems returns
    ''' False.
    ''' </summary>
    Private Sub AddPetRecord(ByVal sender As Object, ByVal e As EventArgs)
        If Not _appUtilities.ComprobarLimiteItems(Data.StringResources.GetStringAt(818)) Then
            EnableFormFields()
            _canModify = True
            lblMensajeEliminar.Visible = False
            ClearFields()
            ' Writes the next identifier into txtcodigo; _currentPetId is passed in alongside the
            ' database.
            Data.DatabaseUtils.FillNextIdentifier(_database, _currentPetId, txtcodigo)
            txtnombre.Focus()
            ' Assigned after ClearFields, which empties _editMode, so the new-record mode wins
            ' over any mode ModoCambios sets while the fields are being cleared.
            _editMode = Data.StringResources.GetStringAt(835)
        Else
            ' At the limit, a modal notice opens instead and the form is left as it was.
            Dim aviso As New Avisos.frmAvisoLimite(_dbConnection, _dbServer, _dbPath, _resizer, _languageCode, Data.StringResources.GetStringAt(846))
            aviso.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Resets _editMode to empty and returns every field to its blank state: text emptied, combo
    ''' selections set to -1 (none), both dates set to now, the status box checked, every photo's
    ''' image and Tag cleared, the main photo hidden and the photo panel given an empty list.
    ''' </summary>
    Private Sub ClearFields()
        _editMode = ""
        txtAlergias.Text = ""
        txtEnfermedades.Text = ""
        txtNotas.Text = ""
        txtcodigo.Text = ""
        txtnombre.Text = ""
        txtIdentificacion.Text = ""
        dpNacimiento.Value = DateTime.Now
        cbEspecie.Text = ""
        txtPeso.Text = ""
        txtAlzada.Text = ""
        cbRaza.SelectedIndex = -1
        txtColor.Text = ""
        cbSexo.SelectedIndex = -1
        txtTipoPelo.Text = ""
        dpFechaAlta.Value = DateTime.Now
        txtUltimaVisita.Text = ""
        txtAtendidoPor.Text = ""
        chkEstado.Checked = True
        picFoto.Tag = ""
        picFoto.Image = Nothing
        picFoto.Visible = False
        picFoto_1.Image = Nothing
        picFoto_2.Image = Nothing
        picFoto_3.Image = Nothing
        picFoto_4.Image = Nothing
        picFoto_5.Image = Nothing
        picFoto_6.Image = Nothing
        picFoto_1.Tag = ""
        picFoto_2.Tag = ""
        picFoto_3.Tag = ""
        picFoto_4.Tag = ""
        picFoto_5.Tag = ""
        picFoto_6.Tag = ""
        PanelTactilFotos.MostrarLista(New List(Of Object)())
        Label27.Visible = True
    End Sub

    ''' <summary>
    ''' The label text follows the checked state, reading one of two resource strings.
    ''' </summary>
    Private Sub UpdateStatusLabel(ByVal sender As Object, ByVal e As EventArgs)
        If chkEstado.Checked Then
            Label3.Text = Data.StringResources.GetStringAt(863)
        Else
            Label3.Text = Data.StringResources.GetStringAt(872)
        End If
    End Sub

    Private Sub OnFieldChanged(ByVal sender As Object, ByVal e As EventArgs)
        If _canModify Then
            If _isLoaded Then ModoCambios()
        End If
    End Sub

    ''' <summary>
    ''' Moves the button panel to the form's top-left corner and shows it; an already chosen edit
    ''' mode is kept, and a default one is set only when none is pending.
    ''' </summary>
    Public Sub ModoCambios()
        fm_boton.Top = 0
        fm_boton.Left = 0
        fm_boton.Visible = True
        lblMensajeEliminar.Visible = False
        If _editMode = "" Then _editMode = Data.StringResources.GetStringAt(885)
    End Sub

    ''' <summary>
    ''' Hides the button panel and rebuilds the panels before reading the modify permission for this
    ''' form's name.
    ''' </summary>
    Private Sub OnCancelClick(ByVal sender As Object, ByVal e As EventArgs)
        fm_boton.Visible = False
        LoadMascotaPanels(True)
        _canModify = _colorizer.ObtenerRestriccionModificar(Me.Name)
    End Sub

    ''' <summary>
    ''' Discards on-screen state by hiding the photo and button panel, rebuilding the panels with
    ''' False and then reloading the pet through LoadPet.
    ''' </summary>
    Private Sub ResetView()
        picFoto.Visible = False
        fm_boton.Visible = False
        LoadMascotaPanels(False)
        LoadPet()
    End Sub
End Class
End Namespace
