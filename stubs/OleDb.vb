' Stand-in for the Jet/ACE OLE DB engine behind System.Data.OleDb, which is not to be had here.
' These classes take the place of System.Data's of the same names, with only the members the
' program calls, and hand the work to SQLite through Mono.Data.Sqlite. The file is the connection
' string's Data Source; the provider and password parts are ignored. "?" marks are bound by
' position as OLE DB does, and the Jet SQL the program sends (DELETE * FROM, #date# literals) is
' put into SQLite's words; [bracketed] names SQLite reads as they are.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Friend ReadOnly Sqlite As New SqliteConnection
        Private m_ConnectionString As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Property ConnectionString() As String
            Get
                Return m_ConnectionString
            End Get
            Set(ByVal value As String)
                m_ConnectionString = value
                For Each part As String In value.Split(";"c)
                    If part.Trim.ToLower.StartsWith("data source=") Then
                        Sqlite.ConnectionString = "Data Source=" & part.Substring(part.IndexOf("="c) + 1).Trim.Replace("\", "/")
                    End If
                Next
            End Set
        End Property

        Public Sub Open()
            Sqlite.Open()
        End Sub

        Public Sub Close()
            Sqlite.Close()
        End Sub
    End Class

    Public Class OleDbParameter
        Public Property Value() As Object
    End Class

    Public Class OleDbParameterCollection
        Friend ReadOnly Items As New List(Of OleDbParameter)

        Public Function Add(ByVal parameterName As String, ByVal type As OleDbType) As OleDbParameter
            Return AddWithValue(parameterName, Nothing)
        End Function

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As OleDbParameter
            Dim parameter As New OleDbParameter With {.Value = value}
            Items.Add(parameter)
            Return parameter
        End Function
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Public Property CommandText() As String
        Public Property Connection() As OleDbConnection
        Public ReadOnly Property Parameters() As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        ''' <summary>
        ''' Jet SQL in SQLite's words, with the parameters in the order of their "?" marks.
        ''' </summary>
        Friend Shared Function ToSqlite(ByVal cmdText As String, ByVal connection As OleDbConnection, ByVal parameters As OleDbParameterCollection) As SqliteCommand
            Dim sql As String = Text.RegularExpressions.Regex.Replace(cmdText, "DELETE\s+\*\s+FROM", "DELETE FROM", Text.RegularExpressions.RegexOptions.IgnoreCase)
            sql = Text.RegularExpressions.Regex.Replace(sql, "#([^#]*)#", "'$1'")
            Dim command As New SqliteCommand(sql, connection.Sqlite)
            For Each parameter As OleDbParameter In parameters.Items
                command.Parameters.Add(New SqliteParameter With {.Value = parameter.Value})
            Next
            Return command
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using command As SqliteCommand = ToSqlite(CommandText, Connection, Parameters)
                Return command.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteScalar() As Object
            Using command As SqliteCommand = ToSqlite(CommandText, Connection, Parameters)
                Return command.ExecuteScalar()
            End Using
        End Function

        ''' <summary>
        ''' The rows are read at once and the SQLite statement ends here, so a reader the caller
        ''' never closes holds no lock on the file.
        ''' </summary>
        Public Function ExecuteReader() As OleDbDataReader
            Dim table As New DataTable
            Using command As SqliteCommand = ToSqlite(CommandText, Connection, Parameters)
                Using reader As SqliteDataReader = command.ExecuteReader()
                    table.Load(reader)
                End Using
            End Using
            Return New OleDbDataReader(table)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbDataReader
        Private ReadOnly m_Table As DataTable
        Private m_Row As Integer = -1

        Friend Sub New(ByVal table As DataTable)
            m_Table = table
        End Sub

        Public Function Read() As Boolean
            m_Row += 1
            Return m_Row < m_Table.Rows.Count
        End Function

        Public Function GetInt32(ByVal ordinal As Integer) As Integer
            Return Convert.ToInt32(m_Table.Rows(m_Row)(ordinal))
        End Function
    End Class

    ''' <summary>
    ''' Fill and Update open and close a closed connection, as ADO.NET does.
    ''' </summary>
    Public Class OleDbDataAdapter
        Friend ReadOnly Sqlite As SqliteDataAdapter

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            Sqlite = New SqliteDataAdapter(OleDbCommand.ToSqlite(selectCommandText, selectConnection, New OleDbParameterCollection))
        End Sub

        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            Return Sqlite.Fill(dataSet, srcTable)
        End Function

        Public Function Update(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            Return Sqlite.Update(dataSet, srcTable)
        End Function
    End Class

    ''' <summary>
    ''' Makes the adapter's INSERT, UPDATE and DELETE from its SELECT.
    ''' </summary>
    Public Class OleDbCommandBuilder
        Private ReadOnly m_Builder As SqliteCommandBuilder

        Public Sub New(ByVal adapter As OleDbDataAdapter)
            m_Builder = New SqliteCommandBuilder(adapter.Sqlite)
        End Sub
    End Class

End Namespace
