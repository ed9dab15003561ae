using System;
using System.Collections;
using System.Configuration;
using System.Data.Common;
using System.Reflection;
using System.Runtime.CompilerServices;

namespace OBRIVIA.Utilities.SQL
{
    /// <summary>
    /// Connections of the provider that a connection string's providerName names (SQL Server where it names none),
    /// for the parts below the data layer that open their own connections.
    /// </summary>
    public static class DbProvider
    {
        static DbProvider()
        {
            UseMariaDbCharsets();
        }

        /// <summary>
        /// MySql.Data 6.9 (the connector of the EF6 provider) reads MariaDB's metadata in MariaDB's own charset names
        /// and knows utf8mb3 only as utf8: the name is made known to it once per process, before its first query.
        /// </summary>
        public static void UseMariaDbCharsets()
        {
            Type map = Type.GetType("MySql.Data.MySqlClient.CharSetMap, MySql.Data");
            if (map == null)
                return;
            RuntimeHelpers.RunClassConstructor(map.TypeHandle);
            var mapping = (IDictionary)map.GetField("mapping", BindingFlags.NonPublic | BindingFlags.Static)?.GetValue(null);
            if (mapping != null && !mapping.Contains("utf8mb3") && mapping.Contains("utf8"))
                mapping["utf8mb3"] = mapping["utf8"];
        }

        private static DbProviderFactory Factory(ConnectionStringSettings settings)
        {
            return DbProviderFactories.GetFactory(string.IsNullOrEmpty(settings.ProviderName) ? "System.Data.SqlClient" : settings.ProviderName);
        }

        public static DbConnection CreateConnection(ConnectionStringSettings settings)
        {
            DbConnection connection = Factory(settings).CreateConnection();
            connection.ConnectionString = settings.ConnectionString;
            return connection;
        }

        public static DbDataAdapter CreateDataAdapter(ConnectionStringSettings settings)
        {
            return Factory(settings).CreateDataAdapter();
        }

        /// <summary>The database that a connection string names, read by its own provider's builder.</summary>
        public static string InitialCatalog(ConnectionStringSettings settings)
        {
            DbConnectionStringBuilder builder = Factory(settings).CreateConnectionStringBuilder();
            builder.ConnectionString = settings.ConnectionString;
            return builder.TryGetValue("Database", out object database) ? Convert.ToString(database) : null;
        }

        public static DbCommand CreateCommand(string sql, DbConnection connection)
        {
            DbCommand command = connection.CreateCommand();
            command.CommandText = sql;
            return command;
        }

        public static DbParameter AddParameter(DbCommand command, string name, object value)
        {
            DbParameter parameter = command.CreateParameter();
            parameter.ParameterName = name;
            parameter.Value = value;
            command.Parameters.Add(parameter);
            return parameter;
        }
    }
}
