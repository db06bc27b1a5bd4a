' Names of the tables and columns of Base/Mascotas.sql, the edit modes and the pieces that the
' form joins into SQL and into the "col='val', " lists of ConexionBD.
Namespace Clientes
    ''' <summary>
    ''' Every member here is a Const or Shared, so the module is only a place to look names up and
    ''' holds no state.
    ''' </summary>
    Public Module Constantes
        Public Const MENSAJEACCION As String = "Ya existe otra mascota con el mismo código: "
        ''' <summary>
        ''' Window title that the limit notice and the history form both use.
        ''' </summary>
        Public Const NOMBRE_APP As String = "Mascotas"

        Public Class Simbolos
            ''' <summary>
            ''' Shared ReadOnly rather than Const because the separator is read at run time from the
            ''' running system: a backslash on Windows, a slash on Unix.
            ''' </summary>
            Public Shared ReadOnly Barra As String = IO.Path.DirectorySeparatorChar.ToString()
            ''' <summary>
            ''' With ComillaComa it frames one entry of the lists that ConexionBD.SepararDatos
            ''' reads: Nombre &amp; IgualComilla &amp; "Rex" &amp; ComillaComa gives Nombre='Rex',
            ''' and any quote inside the value has to be doubled first.
            ''' </summary>
            Public Const IgualComilla As String = "='"
            Public Const ComillaComa As String = "', "
        End Class

        ''' <summary>
        ''' Column names as they go into those lists, where they become the bracketed names of the
        ''' INSERT and UPDATE statements that ConexionBD builds.
        ''' </summary>
        Public Class Columnas
            Public Const ID As String = "ID"
            Public Const Codcliente As String = "Codcliente"
            Public Const CentroCodigo As String = "CentroCodigo"
            Public Const Nombre As String = "Nombre"
            Public Const Identificacion As String = "Identificacion"
            Public Const FechaNacimiento As String = "FechaNacimiento"
            Public Const Especie As String = "Especie"
            Public Const Peso As String = "Peso"
            Public Const Alzada As String = "Alzada"
            Public Const Raza As String = "Raza"
            Public Const Color As String = "Color"
            Public Const Sexo As String = "Sexo"
            Public Const TipoPel As String = "TipoPel"
            Public Const FechaAlta As String = "FechaAlta"
            Public Const Alergias As String = "Alergias"
            Public Const Enfermedades As String = "Enfermedades"
            Public Const Notas As String = "Notas"
            Public Const Foto As String = "Foto"
            Public Const Comentario As String = "Comentario"
        End Class

        Public Class Tablas
            Public Const Mascotas As String = "Mascotas"
            Public Const Razas As String = "Razas"
        End Class

        Public Class Acciones
            Public Const ACCION_AGREGAR As String = "Agregar"
            Public Const ACCION_MODIFICAR As String = "Modificar"
            Public Const ACCION_GUARDAR As String = "Eliminar"
        End Class

        ''' <summary>
        ''' Insert and Update are the same strings as ACCION_AGREGAR and ACCION_MODIFICAR, so a mode
        ''' set through one class matches a comparison made through the other.
        ''' </summary>
        Public Class Accion
            Public Const Insert As String = Acciones.ACCION_AGREGAR
            Public Const Update As String = Acciones.ACCION_MODIFICAR
        End Class

        Public Class SQLSimbolos
            Public Const Seleccionar As String = "SELECT "
            Public Const EstrellaCorchetesAbreCierra As String = "*"
            Public Const Todos As String = "*"
            Public Const De As String = " FROM "
            Public Const Donde As String = " WHERE "
            Public Const IgualComillas As String = "="
            Public Const Y As String = " AND "
        End Class
    End Module
End Namespace
