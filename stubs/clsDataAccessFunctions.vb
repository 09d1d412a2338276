' Stand-in for the maker's data-access library RALNETEC.DataAccess, which is not available here.
' It hands the library's SQL Server text to PostgreSQL through Npgsql. The few T-SQL forms that the
' library uses are rewritten on the way (bracketed names, database..table names, DATEADD units and
' batches of statements with no separator); isnull, getdate and dateadd are SQL functions that
' tsql.sql creates. Data sources are connection strings in the calling program's settings, and
' data sources with the same connection string share one connection and its transaction.
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Text
Imports System.Text.RegularExpressions
Imports Npgsql

Namespace RALNETEC.DataAccess

    Public Class clsDataAccessFunctions

        Private Shared ReadOnly moConnections As New Dictionary(Of String, NpgsqlConnection)
        Private Shared ReadOnly moTransactions As New Dictionary(Of NpgsqlConnection, NpgsqlTransaction)
        Private Shared ReadOnly moIdentities As New Dictionary(Of String, String)

        Public Shared Function GetData(ByVal psSql As String, Optional ByVal psTableName As String = "", Optional ByVal paParameters As SqlParameter() = Nothing, Optional ByVal psDataSource As String = "DataSource") As DataSet
            Dim loDataSet As New DataSet
            Using loCommand As NpgsqlCommand = NewCommand(psSql, psDataSource, paParameters)
                Dim loAdapter As New NpgsqlDataAdapter(loCommand)
                Run(loCommand, Function()
                                   If psTableName = "" Then Return loAdapter.Fill(loDataSet)
                                   Return loAdapter.Fill(loDataSet, psTableName)
                               End Function)
            End Using
            Return loDataSet
        End Function

        Public Shared Function GetValue(ByVal psSql As String, Optional ByVal psDataSource As String = "DataSource") As Object
            Using loCommand As NpgsqlCommand = NewCommand(psSql, psDataSource, Nothing)
                Dim loValue As Object = Run(loCommand, AddressOf loCommand.ExecuteScalar)
                If IsDBNull(loValue) Then Return Nothing
                Return loValue
            End Using
        End Function

        ''' <summary>
        ''' Returns the key that the database gave the new row, read from the identity column of the
        ''' table that the INSERT names, or 0 where that table has none.
        ''' </summary>
        Public Shared Function AddData(ByVal psSql As String, ByVal psTableName As String, Optional ByVal psDataSource As String = "DataSource") As Long
            Using loCommand As NpgsqlCommand = NewCommand(psSql, psDataSource, Nothing)
                Dim loTable As Match = Regex.Match(loCommand.CommandText, "^\s*INSERT\s+INTO\s+([\w$""]+)", RegexOptions.IgnoreCase)
                Dim lsIdentity As String = If(loTable.Success, IdentityColumn(loTable.Groups(1).Value, loCommand.Connection), "")
                If lsIdentity = "" Then
                    Run(loCommand, AddressOf loCommand.ExecuteNonQuery)
                    Return 0
                End If
                loCommand.CommandText &= " RETURNING " & lsIdentity
                Return CLng(Run(loCommand, AddressOf loCommand.ExecuteScalar))
            End Using
        End Function

        Public Shared Function UpdateData(ByVal psSql As String, Optional ByVal psDataSource As String = "DataSource") As Boolean
            Using loCommand As NpgsqlCommand = NewCommand(psSql, psDataSource, Nothing)
                Run(loCommand, AddressOf loCommand.ExecuteNonQuery)
            End Using
            Return True
        End Function

        Public Shared Function DeleteData(ByVal psSql As String, Optional ByVal psDataSource As String = "DataSource") As Boolean
            Return UpdateData(psSql, psDataSource)
        End Function

        ''' <summary>
        ''' True when it opened a transaction, False when one was already open on the connection of
        ''' that data source. Commit and roll back act only for True, so nested saves run in the
        ''' outer transaction.
        ''' </summary>
        Public Shared Function BeginTrans(Optional ByVal psDataSource As String = "DataSource") As Boolean
            Dim loConnection As NpgsqlConnection = Connection(psDataSource)
            If moTransactions.ContainsKey(loConnection) Then Return False
            moTransactions(loConnection) = loConnection.BeginTransaction()
            Return True
        End Function

        Public Shared Sub CommitTrans(ByVal pbTrans As Boolean, Optional ByVal psDataSource As String = "DataSource")
            EndTrans(pbTrans, psDataSource, True)
        End Sub

        Public Shared Sub RollBackTrans(ByVal pbTrans As Boolean, Optional ByVal psDataSource As String = "DataSource")
            EndTrans(pbTrans, psDataSource, False)
        End Sub

        Private Shared Sub EndTrans(ByVal pbTrans As Boolean, ByVal psDataSource As String, ByVal pbCommit As Boolean)
            Dim loConnection As NpgsqlConnection = Connection(psDataSource)
            Dim loTransaction As NpgsqlTransaction = Nothing
            If Not pbTrans OrElse Not moTransactions.TryGetValue(loConnection, loTransaction) Then Exit Sub
            moTransactions.Remove(loConnection)
            If pbCommit Then loTransaction.Commit() Else loTransaction.Rollback()
        End Sub

        Friend Shared Function ConnectionString(ByVal psDataSource As String) As String
            Dim loSetting As ConnectionStringSettings = ConfigurationManager.ConnectionStrings(psDataSource)
            If loSetting Is Nothing Then Throw New ConfigurationErrorsException("No connection string named " & psDataSource & ".")
            Return loSetting.ConnectionString
        End Function

        Private Shared Function Connection(ByVal psDataSource As String) As NpgsqlConnection
            Dim lsConnection As String = ConnectionString(psDataSource)
            Dim loConnection As NpgsqlConnection = Nothing
            If Not moConnections.TryGetValue(lsConnection, loConnection) Then
                loConnection = New NpgsqlConnection(lsConnection)
                loConnection.Open()
                moConnections(lsConnection) = loConnection
            End If
            Return loConnection
        End Function

        Private Shared Function NewCommand(ByVal psSql As String, ByVal psDataSource As String, ByVal paParameters As SqlParameter()) As NpgsqlCommand
            Dim loConnection As NpgsqlConnection = Connection(psDataSource)
            Dim loTransaction As NpgsqlTransaction = Nothing
            moTransactions.TryGetValue(loConnection, loTransaction)
            Dim loCommand As New NpgsqlCommand(ToPostgres(psSql), loConnection, loTransaction)
            If paParameters IsNot Nothing Then
                For Each loParameter As SqlParameter In paParameters
                    loCommand.Parameters.AddWithValue(loParameter.ParameterName.TrimStart("@"c), If(loParameter.Value, DBNull.Value))
                Next
            End If
            Return loCommand
        End Function

        ''' <summary>
        ''' Inside a transaction each statement runs under a savepoint, so a failing statement
        ''' undoes only itself, as on SQL Server, and the caller decides about the rest.
        ''' </summary>
        Private Shared Function Run(ByVal poCommand As NpgsqlCommand, ByVal poWork As Func(Of Object)) As Object
            Dim loTransaction As NpgsqlTransaction = poCommand.Transaction
            If loTransaction Is Nothing Then Return poWork()
            loTransaction.Save("stmt")
            Try
                Run = poWork()
            Catch
                loTransaction.Rollback("stmt")
                Throw
            End Try
            loTransaction.Release("stmt")
        End Function

        Private Shared Function IdentityColumn(ByVal psTable As String, ByVal poConnection As NpgsqlConnection) As String
            Dim lsKey As String = poConnection.ConnectionString & "|" & psTable.ToLowerInvariant()
            Dim lsColumn As String = Nothing
            If Not moIdentities.TryGetValue(lsKey, lsColumn) Then
                Using loCommand As New NpgsqlCommand("SELECT attname FROM pg_attribute WHERE attrelid = to_regclass(@t) AND attidentity <> ''", poConnection)
                    loCommand.Parameters.AddWithValue("t", psTable)
                    lsColumn = If(TryCast(Run(loCommand, AddressOf loCommand.ExecuteScalar), String), "")
                End Using
                moIdentities(lsKey) = lsColumn
            End If
            Return lsColumn
        End Function

        ''' <summary>
        ''' Rewrites the T-SQL forms of the library outside string literals: [Name] becomes
        ''' "name", db..Table becomes Table, DATEADD(mm, ...) quotes its unit, and a DELETE, INSERT
        ''' or UPDATE that follows another statement of a batch at the outer level starts with ";".
        ''' </summary>
        Friend Shared Function ToPostgres(ByVal psSql As String) As String
            Dim loOut As New StringBuilder
            Dim liDepth As Integer
            Dim lbStarted As Boolean
            For Each loToken As Match In Regex.Matches(psSql, "'(?:[^']|'')*'|\[([^\]]*)\]|\w+\.\.|DATEADD\s*\(\s*(\w+)\s*,|\w+|[()]|[^'\[\w()]+", RegexOptions.IgnoreCase)
                Dim lsToken As String = loToken.Value
                If loToken.Groups(1).Success Then
                    lsToken = """" & loToken.Groups(1).Value.ToLowerInvariant() & """"
                ElseIf lsToken.EndsWith("..") Then
                    lsToken = ""
                ElseIf loToken.Groups(2).Success Then
                    lsToken = "dateadd('" & loToken.Groups(2).Value & "',"
                    liDepth += 1
                ElseIf lsToken = "(" Then
                    liDepth += 1
                ElseIf lsToken = ")" Then
                    liDepth -= 1
                ElseIf liDepth = 0 AndAlso Regex.IsMatch(lsToken, "^(DELETE|INSERT|UPDATE)$", RegexOptions.IgnoreCase) AndAlso lbStarted Then
                    lsToken = ";" & lsToken
                End If
                If liDepth = 0 AndAlso Regex.IsMatch(lsToken, "^\w") Then lbStarted = True
                loOut.Append(lsToken)
            Next
            Return loOut.ToString()
        End Function

    End Class

End Namespace
