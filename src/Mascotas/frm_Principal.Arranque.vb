' Sets up the pet-business main window: lanzarPrincipal checks the database, then colours and
' resizes the form and reads its modify restriction, while ApplyLanguage translates the form
' through the shared OLE DB connection. The _isLoaded flag is cleared while the form is being set
' up or translated and set back afterwards. The other methods read the disk and processor values
' from the local Access file and turn the connection's data source into an upper-case database
' name.
Imports System.Data.OleDb
Imports Utilidades

Namespace Mascotas
Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    Private _formWidth As Double
    Private _formHeight As Double

    Private _languages As Idiomas

    'Requerido por el Diseñador de Windows Forms
    Private _components As System.ComponentModel.IContainer

    Public Sub lanzarPrincipal()
        _isLoaded = False
        comprobarBaseDatos()

        _appUtilities = New Utilidades1(_database, _dbServer, _dbPath, _databaseName, Application.StartupPath)

        'Colorear
        _colorizer = New Colorear(_dbConnection, _dbServer, _dbPath, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name & "." & Me.GetType.ToString) 'Carga los colores y añade las propiedades al formulario como ultima propiedad
        _colorizer.ColorearFormulario(Me)
        'Redimensionar
        _resizer.ObtenerDimensiones(_formWidth, _formHeight) 'Obtiene el tamaño del formulario desde la base de datos
        _resizer.CambiarTamaño(Me, Me.Width, Me.Height, _formWidth, _formHeight, True) ' Modifica el tamaño en funcion de la base de datos
        ' The sizes read from the database are replaced by the size the form actually ended up
        ' with.
        _formWidth = Me.Width
        _formHeight = Me.Height
        _canModify = _colorizer.ObtenerRestriccionModificar(Me.Name)
        _isLoaded = True
    End Sub

    ' A host may hand in a closed connection; it is opened here.
    Private Sub comprobarBaseDatos()
        If _dbConnection.State <> ConnectionState.Open Then _dbConnection.Open()
    End Sub

    Private Sub ApplyLanguage()
        ' Any language code other than "Español" triggers translation, while for Spanish the form
        ' is left as it is.
        If _languageCode <> "Español" Then
            _isLoaded = False
            _languages = New Idiomas
            _languages.TraducirFormulario(_dbConnection, Me)
            _isLoaded = True
        End If
    End Sub

    Public Sub ObtenerDisco_Procesador(ByRef disco As String, ByRef procesador As String)
        disco = ""
        procesador = ""

        Dim conn_manejador As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Application.StartupPath & "\Base\Bar_Basee.accdb"
        Dim conn_pro As New OleDb.OleDbConnection(conn_manejador)
        conn_pro.Open()
        Try
            Dim ConProcesos As New ConexionBD(conn_pro)
            Dim dt As DataTableReader
            dt = ConProcesos.ConsultaBD_DataTableReader(Global.Data.StringResources.GetStringAt(2820))


            ' Only the first row is used, and with no rows both outputs stay empty strings.
            If dt.Read Then
                disco = dt.Item("disco")
                procesador = dt.Item("procesador")
            End If
            dt.Close()
        Finally
            conn_pro.Close()
        End Try
    End Sub

    Public Function obtenerNombreBD() As String
        ' Keeps the text before the first dot of the file name, so "Base\mascotas.accdb" gives
        ' "mascotas", which is returned as "MASCOTAS".
        Return UCase(Split(System.IO.Path.GetFileName(_dbConnection.DataSource), ".")(0))
    End Function

    'Descartar reemplazos de un formulario para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the components throws.
        Try
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
