using System.Configuration;
using System.Data.Common;

namespace OBRIVIA.Utilities.SQL
{
    /// <summary>
    /// Connections of the provider that a connection string's providerName names (SQL Server where it names none),
    /// for the parts below the data layer that open their own connections.
    /// </summary>
    public static class DbProvider
    {
        public static DbConnection CreateConnection(ConnectionStringSettings settings)
        {
            string provider = string.IsNullOrEmpty(settings.ProviderName) ? "System.Data.SqlClient" : settings.ProviderName;
            DbConnection connection = DbProviderFactories.GetFactory(provider).CreateConnection();
            connection.ConnectionString = settings.ConnectionString;
            return connection;
        }

        public static DbCommand CreateCommand(string sql, DbConnection connection)
        {
            DbCommand command = connection.CreateCommand();
            command.CommandText = sql;
            return command;
        }
    }
}
