Imports Pelravia.Practices.EnterpriseLibrary.Data

Namespace Pelravia.UserControls

    ''' <summary>
    ''' Builds the queries that the record selector and its selection window run over the caller's SelectQuery
    ''' </summary>
    ''' <remarks>The SQL written here runs unchanged on SQL Server and on SQLite</remarks>
    Public Class GlobalControlFunctions

        ''' <summary>
        ''' Checks a query against the database
        ''' </summary>
        ''' <param name="query">The caller's select query</param>
        ''' <param name="connectionString">Name of the connection in web.config; empty for the default one</param>
        ''' <returns>String.Empty when the database refuses the query, else a query that reads its columns and their data types</returns>
        Public Function CheckQuery(ByVal query As String, ByVal connectionString As String) As String
            Dim columnsQuery As String = ReturnValidQuery(query, "", "1 = 0", connectionString)
            Try
                Dim db As New Database(connectionString)
                db.ExecuteDataSet(CommandType.Text, columnsQuery)
            Catch ex As DbException
                Return String.Empty
            End Try
            Return columnsQuery
        End Function

        ''' <summary>
        ''' Selects from the query as the derived table 'a', so that filters name its columns as a.[column]
        ''' </summary>
        ''' <param name="query">The caller's select query</param>
        ''' <param name="columns">Comma separated columns to select; empty for all of them</param>
        ''' <param name="filter">Condition for the WHERE clause; empty for none</param>
        ''' <param name="connectionString">Name of the connection the query is meant for</param>
        Public Function ReturnValidQuery(ByVal query As String, ByVal columns As String, ByVal filter As String, ByVal connectionString As String) As String
            Dim sql As New StringBuilder("SELECT ")
            If String.IsNullOrEmpty(columns) Then
                sql.Append("*")
            Else
                sql.Append(columns)
            End If
            sql.Append(" FROM (").Append(query).Append(") a")
            If Not String.IsNullOrEmpty(filter) Then
                sql.Append(" WHERE ").Append(filter)
            End If
            Return sql.ToString
        End Function

    End Class

End Namespace
