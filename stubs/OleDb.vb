' Stand-in: the OLE DB provider for Access (Microsoft.ACE.OLEDB), which can't be had here and
' which Mono does not implement. It keeps the few members the program calls and hands the work
' to SQLite (Mono.Data.Sqlite). A database file that is missing is made from the .sql script of
' the same name beside it. A saved command such as "GUR_MASCOTA 42" runs the statement stored
' under that name in the table ConsultasGuardadas, with the words after the name as parameters.
Namespace System.Data.OleDb
    Public Class OleDbConnection
        Private ReadOnly _ruta As String
        Friend ReadOnly Sqlite As SqliteConnection

        ''' <summary>
        ''' Only the Data Source key is read, and Provider and every other key are ignored; the real
        ''' OleDbConnection throws when the string names no Provider.
        ''' </summary>
        Public Sub New(ByVal connectionString As String)
            For Each parte As String In connectionString.Split(";"c)
                Dim clave() As String = parte.Split(New Char() {"="c}, 2)
                If clave.Length = 2 AndAlso clave(0).Trim().ToLowerInvariant() = "data source" Then
                    _ruta = clave(1).Trim().Replace("\"c, IO.Path.DirectorySeparatorChar)
                End If
            Next
            Sqlite = New SqliteConnection("Data Source=" & _ruta)
        End Sub

        Public ReadOnly Property DataSource As String
            Get
                Return _ruta
            End Get
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return Sqlite.State
            End Get
        End Property

        Public Sub Open()
            Dim script As String = IO.Path.ChangeExtension(_ruta, ".sql")
            Dim crear As Boolean = Not IO.File.Exists(_ruta)
            If crear AndAlso Not IO.File.Exists(script) Then Throw New IO.FileNotFoundException("Could not find file.", _ruta)
            Sqlite.Open()
            If crear Then
                Using comando As New SqliteCommand(IO.File.ReadAllText(script), Sqlite)
                    comando.ExecuteNonQuery()
                End Using
            End If
        End Sub

        Public Sub Close()
            Sqlite.Close()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Public ReadOnly SelectCommand As OleDbCommand

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            Using adaptador As New SqliteDataAdapter(SelectCommand.CommandText, SelectCommand.Connection.Sqlite)
                For Each valor As Object In SelectCommand.Parameters.Valores
                    adaptador.SelectCommand.Parameters.Add(New SqliteParameter With {.Value = valor})
                Next
                Return adaptador.Fill(dataSet, srcTable)
            End Using
        End Function
    End Class

    Public Class OleDbParameterCollection
        Friend ReadOnly Valores As New List(Of Object)

        ''' <summary>
        ''' Keeps only the value and returns nothing, where the real collection returns the
        ''' OleDbParameter it adds; dropping the name matches OleDb, which binds ? marks by
        ''' position.
        ''' </summary>
        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            Valores.Add(value)
        End Sub
    End Class

    Public Class OleDbCommand
        Friend ReadOnly CommandText As String
        Friend ReadOnly Connection As OleDbConnection
        Public ReadOnly Parameters As New OleDbParameterCollection

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Dim texto As String = CommandText
            Dim valores As New List(Of Object)(Parameters.Valores)
            Dim partes() As String = CommandText.Trim().Split(New Char() {" "c}, 2)
            Dim sentencia As Object = Nothing
            If partes.Length = 2 AndAlso Array.IndexOf(New String() {"SELECT", "INSERT", "UPDATE", "DELETE", "CREATE", "DROP", "ALTER"}, partes(0).ToUpperInvariant()) < 0 Then
                Using busqueda As New SqliteCommand("SELECT Sentencia FROM ConsultasGuardadas WHERE Nombre = ?", Connection.Sqlite)
                    busqueda.Parameters.Add(New SqliteParameter With {.Value = partes(0)})
                    sentencia = busqueda.ExecuteScalar()
                End Using
            End If
            If sentencia IsNot Nothing Then
                texto = CStr(sentencia)
                valores.Clear()
                For Each valor As String In partes(1).Split(","c)
                    valores.Add(valor.Trim())
                Next
            End If
            Using comando As New SqliteCommand(texto, Connection.Sqlite)
                For Each valor As Object In valores
                    comando.Parameters.Add(New SqliteParameter With {.Value = valor})
                Next
                Return comando.ExecuteNonQuery()
            End Using
        End Function
    End Class
End Namespace
