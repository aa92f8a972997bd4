' Stand-in for the Jet engine behind System.Data.OleDb, which can't be had here (under Mono,
' OleDbConnection is not implemented). It holds only the members the forms call and hands the
' SQL, as they write it, to SQLite through Mono.Data.Sqlite: the task database named by the
' connection string's Data Source is an SQLite file.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly Connection As SqliteConnection

        ''' <summary>
        ''' Takes the file from "Provider = ...;Data Source =&lt;file&gt;".
        ''' </summary>
        Public Sub New(ByVal ConnectionString As String)
            Dim DataSource As String = ""
            For Each Part As String In ConnectionString.Split(";"c)
                Dim Pair As String() = Part.Split(New Char() {"="c}, 2)
                If Pair.Length = 2 AndAlso Pair(0).Trim().ToLower() = "data source" Then DataSource = Pair(1).Trim()
            Next
            Connection = New SqliteConnection("Data Source=" & DataSource.Replace("\", IO.Path.DirectorySeparatorChar) & ";FailIfMissing=True")
        End Sub

        Public Sub Open()
            Connection.Open()
        End Sub

        Public Sub Close()
            Connection.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Connection.Dispose()
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Friend ReadOnly Command As SqliteCommand
        Public ReadOnly Parameters As OleDbParameterCollection

        Public Sub New(ByVal Sql As String, ByVal Connection As OleDbConnection)
            Command = New SqliteCommand(Sql, Connection.Connection)
            Parameters = New OleDbParameterCollection(Command)
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Return Command.ExecuteNonQuery()
        End Function

        Public Function ExecuteScalar() As Object
            Return Command.ExecuteScalar()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Command.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' As in OLE DB, the names are not used: the values bind to the ? marks in the order added.
    ''' </summary>
    Public Class OleDbParameterCollection
        Private ReadOnly Command As SqliteCommand

        Friend Sub New(ByVal Command As SqliteCommand)
            Me.Command = Command
        End Sub

        Public Function AddWithValue(ByVal ParameterName As String, ByVal Value As Object) As SqliteParameter
            Dim Parameter As New SqliteParameter()
            Parameter.Value = Value
            Command.Parameters.Add(Parameter)
            Return Parameter
        End Function
    End Class

    Public Class OleDbDataAdapter
        Private ReadOnly Adapter As SqliteDataAdapter

        Public Sub New(ByVal Sql As String, ByVal Connection As OleDbConnection)
            Adapter = New SqliteDataAdapter(Sql, Connection.Connection)
        End Sub

        Public Function Fill(ByVal DataSet As DataSet, ByVal SrcTable As String) As Integer
            Return Adapter.Fill(DataSet, SrcTable)
        End Function
    End Class

End Namespace
