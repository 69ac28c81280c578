' Stand-in for the host's database access (Brividor.Solo1.Core.CoreConnection): the real work, against
' PostgreSQL through Npgsql.
Imports Npgsql

Namespace Brividor.Solo1.Core

    Public Class CoreConnection

        Private ReadOnly mConnectionString As String
        Private ReadOnly mTipoDatabase As String
        Private mConnection As NpgsqlConnection
        Private mTransaction As NpgsqlTransaction
        Private mAdapter As NpgsqlDataAdapter
        Private mBuilder As NpgsqlCommandBuilder

        Public Sub New(connectionString As String, tipoDatabase As String)
            mConnectionString = connectionString
            mTipoDatabase = tipoDatabase
        End Sub

        ''' <summary>
        ''' Opens the connection; on failure shows the error when MostraErrore is True and returns False.
        ''' Condivisa is accepted as the host takes it: this stand-in opens its own connection either way.
        ''' </summary>
        Public Function OpenConnection(MostraErrore As Boolean, Optional Condivisa As Boolean = False) As Boolean
            Try
                If Not String.IsNullOrEmpty(mTipoDatabase) AndAlso Not mTipoDatabase.Equals("PostgreSQL", StringComparison.OrdinalIgnoreCase) Then
                    Throw New NotSupportedException("Tipo di database non gestito: " & mTipoDatabase)
                End If
                mConnection = New NpgsqlConnection(mConnectionString)
                mConnection.Open()
                Return True
            Catch ex As Exception
                mConnection = Nothing
                If MostraErrore Then CoreFunctions.MostraErrore(ex, New StackTrace(True), "", MsgBoxStyle.Exclamation, "")
                Return False
            End Try
        End Function

        Private Function NewCommand(sql As String) As NpgsqlCommand
            Return New NpgsqlCommand(sql, mConnection, mTransaction)
        End Function

        Public Function FillDataTable(sql As String) As DataTable
            Dim table As New DataTable()
            Using adapter As New NpgsqlDataAdapter(NewCommand(sql))
                adapter.Fill(table)
            End Using
            Return table
        End Function

        ''' <summary>Fills a DataSet and keeps its adapter, so UpdateDataSet can write the changed rows back.</summary>
        Public Function FillDataSet(sql As String) As DataSet
            CloseDataSet()
            Dim data As New DataSet()
            mAdapter = New NpgsqlDataAdapter(NewCommand(sql))
            mAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            mBuilder = New NpgsqlCommandBuilder(mAdapter)
            mAdapter.Fill(data)
            Return data
        End Function

        ''' <summary>Writes the changed rows of the last filled DataSet back, inside the open transaction if any.</summary>
        Public Function UpdateDataSet(data As DataSet) As Integer
            If mAdapter Is Nothing Then Throw New InvalidOperationException("Nessun DataSet caricato")
            mAdapter.UpdateCommand = mBuilder.GetUpdateCommand()
            mAdapter.InsertCommand = mBuilder.GetInsertCommand()
            mAdapter.DeleteCommand = mBuilder.GetDeleteCommand()
            For Each command As NpgsqlCommand In {mAdapter.UpdateCommand, mAdapter.InsertCommand, mAdapter.DeleteCommand}
                command.Connection = mConnection
                command.Transaction = mTransaction
            Next
            Return mAdapter.Update(data.Tables(0))
        End Function

        Public Sub CloseDataSet()
            If mBuilder IsNot Nothing Then mBuilder.Dispose()
            If mAdapter IsNot Nothing Then mAdapter.Dispose()
            mBuilder = Nothing
            mAdapter = Nothing
        End Sub

        Public Sub BeginTransaction()
            mTransaction = mConnection.BeginTransaction()
        End Sub

        Public Sub CommitTransaction()
            mTransaction.Commit()
            mTransaction = Nothing
        End Sub

        Public Sub RollbackTransaction()
            mTransaction.Rollback()
            mTransaction = Nothing
        End Sub

        ''' <summary>True while a transaction is open.</summary>
        Public ReadOnly Property Transaction As Boolean
            Get
                Return mTransaction IsNot Nothing
            End Get
        End Property

        ''' <summary>Closes the connection; an open transaction is rolled back.</summary>
        Public Sub CloseConnection()
            CloseDataSet()
            If mTransaction IsNot Nothing Then RollbackTransaction()
            If mConnection IsNot Nothing Then mConnection.Dispose()
            mConnection = Nothing
        End Sub

    End Class

End Namespace
