Namespace Pelravia.Practices.EnterpriseLibrary.Data

    ''' <summary>
    ''' A database named by a connectionStrings entry of web.config, reached through ADO.NET's provider factories
    ''' </summary>
    Public Class Database
        Private ReadOnly _factory As DbProviderFactory
        Private ReadOnly _connectionString As String

        ''' <param name="name">Name of the connectionStrings entry; empty for ConfigManager.ConnectionStringName</param>
        Public Sub New(ByVal name As String)
            If String.IsNullOrEmpty(name) Then
                name = ConfigManager.ConnectionStringName
            End If
            Dim settings As ConnectionStringSettings = ConfigurationManager.ConnectionStrings(name)
            If settings Is Nothing Then
                Throw New ConfigurationErrorsException("web.config has no connection string named '" & name & "'.")
            End If
            If String.IsNullOrEmpty(settings.ProviderName) Then
                _factory = DbProviderFactories.GetFactory("System.Data.SqlClient")
            Else
                _factory = DbProviderFactories.GetFactory(settings.ProviderName)
            End If
            _connectionString = settings.ConnectionString
        End Sub

        ''' <summary>
        ''' Runs a command and returns what it reads
        ''' </summary>
        ''' <param name="parameterValues">Values of the command's parameters, named @p0, @p1 and so on</param>
        Public Function ExecuteDataSet(ByVal commandType As CommandType, ByVal commandText As String, ByVal ParamArray parameterValues() As Object) As DataSet
            Using connection As DbConnection = _factory.CreateConnection()
                connection.ConnectionString = _connectionString
                Using command As DbCommand = connection.CreateCommand()
                    command.CommandType = commandType
                    command.CommandText = commandText
                    For index As Integer = 0 To parameterValues.Length - 1
                        Dim parameter As DbParameter = command.CreateParameter()
                        parameter.ParameterName = "@p" & index
                        parameter.Value = parameterValues(index)
                        command.Parameters.Add(parameter)
                    Next
                    Dim adapter As DbDataAdapter = _factory.CreateDataAdapter()
                    adapter.SelectCommand = command
                    Dim ds As New DataSet
                    adapter.Fill(ds)
                    Return ds
                End Using
            End Using
        End Function

    End Class

    ''' <summary>
    ''' Data settings read from web.config
    ''' </summary>
    Public NotInheritable Class ConfigManager

        ''' <summary>
        ''' Name of the default connection: appSettings key ConnectionStringName
        ''' </summary>
        Public Shared ReadOnly Property ConnectionStringName() As String
            Get
                Return ConfigurationManager.AppSettings("ConnectionStringName")
            End Get
        End Property

    End Class

End Namespace
