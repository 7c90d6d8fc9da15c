Option Compare Binary
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Data
Imports System.Data.SqlClient

''' <summary>
''' The project's data layer over System.Data.SqlClient: one connection, one command at a time and
''' an optional transaction. Setting Query starts a new command, so parameters never carry over
''' from one call to the next. A SqlException leaves as the matching class of CustomExceptions.vb.
''' </summary>
Public NotInheritable Class SqlDataAccessLayer
    Implements IDisposable

    Private _connection As SqlConnection
    Private _transaction As SqlTransaction
    Private _command As SqlCommand

    Public Sub CreateConnection(ByVal connectionString As String)
        Try
            _connection = New SqlConnection(connectionString)
            _connection.Open()
        Catch ex As SqlException
            Throw Translate(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A name without white space runs as a stored procedure; any other text, such as a SELECT,
    ''' runs as a text command.
    ''' </summary>
    Public Property Query() As String
        Get
            If _command Is Nothing Then Return Nothing
            Return _command.CommandText
        End Get
        Set(ByVal value As String)
            If _command IsNot Nothing Then _command.Dispose()
            _command = New SqlCommand(value, _connection, _transaction)
            If value.Trim().IndexOfAny(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}) < 0 Then
                _command.CommandType = CommandType.StoredProcedure
            Else
                _command.CommandType = CommandType.Text
            End If
        End Set
    End Property

    Public Sub AddParameter(ByVal name As String, ByVal value As Object)
        If value Is Nothing Then value = DBNull.Value
        _command.Parameters.AddWithValue(name, value)
    End Sub

    Public Function ExecuteDataTable() As DataTable
        Dim table As New DataTable()
        Try
            Using adapter As New SqlDataAdapter(_command)
                adapter.Fill(table)
            End Using
        Catch ex As SqlException
            table.Dispose()
            Throw Translate(ex)
        End Try
        Return table
    End Function

    Public Function ExecuteScalar() As Object
        Try
            Return _command.ExecuteScalar()
        Catch ex As SqlException
            Throw Translate(ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns the number of rows affected.
    ''' </summary>
    Public Function ExecuteNonQuery() As Integer
        Try
            Return _command.ExecuteNonQuery()
        Catch ex As SqlException
            Throw Translate(ex)
        End Try
    End Function

    ''' <summary>
    ''' The commands set up after this call run in the transaction until CommitTransaction.
    ''' Disposing without a commit rolls it back.
    ''' </summary>
    Public Sub BeginTransaction()
        Try
            _transaction = _connection.BeginTransaction()
        Catch ex As SqlException
            Throw Translate(ex)
        End Try
    End Sub

    Public Sub CommitTransaction()
        Try
            _transaction.Commit()
            _transaction.Dispose()
            _transaction = Nothing
        Catch ex As SqlException
            Throw Translate(ex)
        End Try
    End Sub

    Private Shared Function Translate(ByVal ex As SqlException) As DataAccessLayerException
        Select Case ex.Number
            Case 2601, 2627
                Return New DataAccessLayerUniqueConstraintException(ex.Message, ex)
            Case 18456, 4060
                Return New DataAccessLayerLoginException(ex.Message, ex)
            Case 547
                Return New DataAccessLayerForeignKeyException(ex.Message, ex)
            Case 1205
                Return New DataAccessLayerDeadLockException(ex.Message, ex)
            Case Else
                Return New DataAccessLayerException(ex.Message, ex)
        End Select
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If _command IsNot Nothing Then _command.Dispose()
        If _transaction IsNot Nothing Then
            Try
                _transaction.Rollback()
            Catch ex As InvalidOperationException
            End Try
            _transaction.Dispose()
            _transaction = Nothing
        End If
        If _connection IsNot Nothing Then _connection.Dispose()
    End Sub
End Class
