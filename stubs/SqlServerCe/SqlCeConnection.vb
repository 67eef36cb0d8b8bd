' Stand-in for SQL Server Compact (System.Data.SqlServerCe): hands the work on to SQLite
' (Mono.Data.Sqlite). A .sdf file is a SQLite file here.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.SqlServerCe

    ''' <summary>Connection to a settings file; only the Data Source part of the string is used.</summary>
    Public Class SqlCeConnection
        Implements IDisposable

        Friend ReadOnly Inner As New SqliteConnection()
        Private m_ConnectionString As String = ""

        Public Property ConnectionString As String
            Get
                Return m_ConnectionString
            End Get
            Set(value As String)
                m_ConnectionString = value
                Dim b As New Common.DbConnectionStringBuilder()
                b.ConnectionString = value
                Dim file As String = ""
                If b.ContainsKey("Data Source") Then file = CStr(b("Data Source"))
                ' The password part is dropped: the files here are not encrypted. The native library
                ' opens the path as given (MONO_IOMAP maps managed IO only), so backslashes are turned.
                If IO.Path.DirectorySeparatorChar = "/"c Then file = file.Replace("\"c, "/"c)
                Inner.ConnectionString = "Data Source=" & file & ";Version=3"
            End Set
        End Property

        Public Sub Open()
            Inner.Open()
        End Sub

        Public Sub Close()
            Inner.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub

        ''' <summary>
        ''' Maps what SQLite lacks in the SQL the product gives; all else runs unchanged.
        ''' @@IDENTITY becomes last_insert_rowid(), which SQLite keeps per connection.
        ''' </summary>
        Friend Shared Function MapSql(sql As String) As String
            Return sql.Replace("@@IDENTITY", "last_insert_rowid()")
        End Function
    End Class

    Public Class SqlCeParameterCollection
        Private ReadOnly m_Inner As SqliteParameterCollection

        Friend Sub New(inner As SqliteParameterCollection)
            m_Inner = inner
        End Sub

        Public Sub AddWithValue(name As String, value As Object)
            m_Inner.AddWithValue(name, value)
        End Sub

        Public Sub Clear()
            m_Inner.Clear()
        End Sub
    End Class

    Public Class SqlCeCommand
        Implements IDisposable

        Private ReadOnly m_Inner As New SqliteCommand()
        Private m_Connection As SqlCeConnection

        Public Property Connection As SqlCeConnection
            Get
                Return m_Connection
            End Get
            Set(value As SqlCeConnection)
                m_Connection = value
                m_Inner.Connection = If(value Is Nothing, Nothing, value.Inner)
            End Set
        End Property

        Public Property CommandText As String

        Public ReadOnly Property Parameters As SqlCeParameterCollection
            Get
                Return New SqlCeParameterCollection(m_Inner.Parameters)
            End Get
        End Property

        Private Function Prepared() As SqliteCommand
            m_Inner.CommandText = SqlCeConnection.MapSql(CommandText)
            Return m_Inner
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return Prepared().ExecuteNonQuery()
        End Function

        Public Function ExecuteScalar() As Object
            Return Prepared().ExecuteScalar()
        End Function

        Public Function ExecuteReader() As SqlCeDataReader
            ' The rows are read at once, so a reader the caller never closes holds no lock on the file.
            Dim table As New DataTable()
            Using r = Prepared().ExecuteReader()
                table.Load(r)
            End Using
            Return New SqlCeDataReader(table)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            m_Inner.Dispose()
        End Sub
    End Class

    Public Class SqlCeDataReader
        Private ReadOnly m_Reader As DataTableReader

        Friend Sub New(table As DataTable)
            m_Reader = table.CreateDataReader()
        End Sub

        Public Function Read() As Boolean
            Return m_Reader.Read()
        End Function

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return m_Reader(name)
            End Get
        End Property
    End Class

    Public Class SqlCeDataAdapter
        Implements IDisposable

        Private ReadOnly m_Inner As SqliteDataAdapter

        Public Sub New(selectCommandText As String, connection As SqlCeConnection)
            m_Inner = New SqliteDataAdapter(SqlCeConnection.MapSql(selectCommandText), connection.Inner)
        End Sub

        Public Function Fill(dataSet As DataSet) As Integer
            Return m_Inner.Fill(dataSet)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            m_Inner.Dispose()
        End Sub
    End Class

End Namespace
