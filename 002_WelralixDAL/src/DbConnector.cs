/*
 * Holds one shared connection and provider factory for every model. SetConnection must run before
 * any model is constructed, since their constructors read both values.
 */
using System.Data.Common;

namespace Welralix.DAL
{
    public static class DbConnector
    {
        private static DbConnection _connection;
        private static DbProviderFactory _factory;

        public static DbConnection Connection => _connection;

        public static DbProviderFactory ProviderFactory => _factory;

        public static void SetConnection(DbConnection connection, DbProviderFactory factory)
        {
            _connection = connection;
            _factory = factory;
        }
    }
}
