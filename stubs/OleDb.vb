' A small working replacement for System.Data.OleDb, which is not implemented under Mono. It holds
' only what DBHandel calls and hands each call on to the System.Data.Odbc class of the same role,
' which binds ? placeholders by position as OLE DB does. The connection string passes through as it
' is, so it is an ODBC one here, such as Driver=SQLite3;Database=FILE.
Namespace Global.System.Data.OleDb
    Public Class OleDbConnection
        Friend ReadOnly Inner As Odbc.OdbcConnection

        Public Sub New(ByVal ConnectionString As String)
            Inner = New Odbc.OdbcConnection(ConnectionString)
        End Sub
        Public Sub Open()
            Inner.Open()
        End Sub
        Public Sub Close()
            Inner.Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Private ReadOnly Inner As Odbc.OdbcCommand

        Public Sub New(ByVal CommandText As String, ByVal Connection As OleDbConnection)
            Inner = New Odbc.OdbcCommand(CommandText, Connection.Inner)
        End Sub
        Public ReadOnly Property Parameters As Odbc.OdbcParameterCollection
            Get
                Return Inner.Parameters
            End Get
        End Property
        Public Function ExecuteNonQuery() As Integer
            Return Inner.ExecuteNonQuery()
        End Function
    End Class

    Public Class OleDbDataAdapter
        Friend ReadOnly Inner As Odbc.OdbcDataAdapter

        Public Sub New(ByVal SelectCommandText As String, ByVal SelectConnectionString As String)
            Inner = New Odbc.OdbcDataAdapter(SelectCommandText, SelectConnectionString)
        End Sub
        Public ReadOnly Property SelectCommand As Odbc.OdbcCommand
            Get
                Return Inner.SelectCommand
            End Get
        End Property
        Public Function Fill(ByVal DataSet As DataSet, ByVal SrcTable As String) As Integer
            Return Inner.Fill(DataSet, SrcTable)
        End Function
        Public Function Update(ByVal DataSet As DataSet, ByVal SrcTable As String) As Integer
            Return Inner.Update(DataSet, SrcTable)
        End Function
    End Class

    Public Class OleDbCommandBuilder
        Private ReadOnly Inner As Odbc.OdbcCommandBuilder

        Public Sub New(ByVal Adapter As OleDbDataAdapter)
            Inner = New Odbc.OdbcCommandBuilder(Adapter.Inner)
        End Sub
    End Class
End Namespace
