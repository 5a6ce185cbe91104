' STAND-IN for the Jet/ACE OLE DB engine (System.Data.OleDb), which is a Windows engine that this
' machine cannot have. It keeps the OleDb names and the members that the program calls and hands
' the work on to SQLite through Mono.Data.Sqlite: "Data Source" of the connection string names the
' file (backslashes read as "/"), the .mdb file is a SQLite file, and a missing file fails to open
' as with Jet. SQLite's errors reach the callers as OleDbException.
Imports System.ComponentModel
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbException
        Inherits DbException

        Public Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
        End Sub

        Friend Shared Function Desde(ex As Exception) As Exception
            If TypeOf ex Is SqliteException OrElse TypeOf ex Is InvalidOperationException Then Return New OleDbException(ex.Message, ex)
            Return ex
        End Function

        ' Runs one call of the engine, its errors reaching the caller as Desde hands them on.
        Friend Shared Function Traducir(Of T)(llamada As Func(Of T)) As T
            Try
                Return llamada()
            Catch ex As Exception
                Throw Desde(ex)
            End Try
        End Function
    End Class

    Public Class OleDbConnection
        Inherits Component

        Friend Sqlite As SqliteConnection
        Public ReadOnly Property ConnectionString As String

        ' Like Jet, an adapter opens and closes the connection itself when it is not open.
        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
            Sqlite = New SqliteConnection("Data Source=" & DataSource & ";FailIfMissing=True")
        End Sub

        ' The file named by "Data Source", backslashes read as "/".
        Public ReadOnly Property DataSource As String
            Get
                For Each parte As String In ConnectionString.Split(";"c)
                    Dim kv() As String = parte.Split("="c)
                    If kv.Length = 2 AndAlso kv(0).Trim().ToLower() = "data source" Then Return kv(1).Trim().Replace("\", "/")
                Next
                Return ""
            End Get
        End Property

        Public ReadOnly Property Database As String
            Get
                Return IO.Path.GetFileNameWithoutExtension(DataSource)
            End Get
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return Sqlite.State
            End Get
        End Property

        Public Sub Open()
            Try
                Sqlite.Open()
            Catch ex As Exception
                Throw OleDbException.Desde(ex)
            End Try
        End Sub

        Public Sub Close()
            Sqlite.Close()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            Close()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public Class OleDbCommand
        Inherits Component

        Friend Sqlite As SqliteCommand

        Public Sub New()
            Sqlite = New SqliteCommand()
        End Sub

        Public Sub New(sql As String, connection As OleDbConnection)
            Sqlite = New SqliteCommand(sql, connection.Sqlite)
        End Sub

        Friend Sub New(command As SqliteCommand)
            Sqlite = command
        End Sub

        Public ReadOnly Property Parameters As New OleDbParameterCollection(Me)

        Public Function ExecuteReader() As OleDbDataReader
            Return OleDbException.Traducir(Function() New OleDbDataReader(Sqlite.ExecuteReader()))
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return OleDbException.Traducir(Function() Sqlite.ExecuteNonQuery())
        End Function
    End Class

    Public Class OleDbParameterCollection
        Private ReadOnly comando As OleDbCommand

        Friend Sub New(comando As OleDbCommand)
            Me.comando = comando
        End Sub

        ' As with OleDb, the parameters fill the "?" marks in the order they are added.
        Public Sub AddWithValue(nombre As String, valor As Object)
            comando.Sqlite.Parameters.Add(New SqliteParameter With {.Value = valor})
        End Sub
    End Class

    Public Class OleDbDataReader
        Private ReadOnly lector As SqliteDataReader

        Friend Sub New(lector As SqliteDataReader)
            Me.lector = lector
        End Sub

        Public Function Read() As Boolean
            Return lector.Read()
        End Function

        Default Public ReadOnly Property Item(nombre As String) As Object
            Get
                Return lector(nombre)
            End Get
        End Property
    End Class

    Public Class OleDbDataAdapter
        Inherits Component

        Friend Sqlite As SqliteDataAdapter
        Private _insertCommand As OleDbCommand

        Public Sub New(sql As String, connection As OleDbConnection)
            Sqlite = New SqliteDataAdapter(sql, connection.Sqlite)
        End Sub

        Public Property InsertCommand As OleDbCommand
            Get
                Return _insertCommand
            End Get
            Set(value As OleDbCommand)
                _insertCommand = value
                Sqlite.InsertCommand = value.Sqlite
            End Set
        End Property

        Public Function Fill(tabla As DataTable) As Integer
            Return Soltar(OleDbException.Traducir(Function() Sqlite.Fill(tabla)))
        End Function

        Public Function Fill(ds As DataSet, Optional nombre As String = "Table") As Integer
            Return Soltar(OleDbException.Traducir(Function() Sqlite.Fill(ds, nombre)))
        End Function

        ' SQLite keeps a run command's statement, and with it the file, open past the connection's
        ' Close, which Jet does not: setting the command's connection again lets the statement go.
        Private Function Soltar(filas As Integer) As Integer
            Sqlite.SelectCommand.Connection = Sqlite.SelectCommand.Connection
            Return filas
        End Function

        Public Function Update(tabla As DataTable) As Integer
            Return OleDbException.Traducir(Function() Sqlite.Update(tabla))
        End Function

        Public Function Update(ds As DataSet) As Integer
            Return OleDbException.Traducir(Function() Sqlite.Update(ds))
        End Function
    End Class

    Public Class OleDbCommandBuilder
        Inherits Component

        Private ReadOnly constructor As SqliteCommandBuilder

        Public Sub New(adapter As OleDbDataAdapter)
            constructor = New SqliteCommandBuilder(adapter.Sqlite)
        End Sub

        Public Function GetInsertCommand(useColumnsForParameterNames As Boolean) As OleDbCommand
            Return New OleDbCommand(constructor.GetInsertCommand(useColumnsForParameterNames))
        End Function
    End Class

End Namespace
