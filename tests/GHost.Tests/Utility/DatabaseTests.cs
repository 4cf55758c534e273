/*
 * Integration tests that run the database wrapper against a live PostgreSQL server over ODBC.
 * Connect takes the connection string from the environment, or a local default, and opens the
 * connector; each test closes it in a finally block. TVehicleDB is a minimal TDBExe subclass that
 * lets the tests call its execute and query methods directly. The second test pins exactly what a
 * failed statement reports.
 */
using System;
using System.Data;
using Cydatro.AVLS.GHost.Utility.Database;
using Xunit;

namespace GHost.Tests.Utility
{
    /// <summary>Runs against the PostgreSQL that .ci/run starts, through unixODBC and odbc-postgresql;
    /// GHOST_ODBC overrides the connection string.</summary>
    public class DatabaseTests
    {
        class TVehicleDB : TDBExe
        {
            public TVehicleDB(TDBConnector c) : base(c) { }
            /// <summary>
            /// Execution and QueryData are reached only through a TDBExe subclass, so these
            /// wrappers forward to them.
            /// </summary>
            public void Exec(string sql) { Execution(sql); }
            public DataTable Query(string sql) { return QueryData(sql); }
        }

        static TDBConnector_Odbc Connect()
        {
            string cs = Environment.GetEnvironmentVariable("GHOST_ODBC");
            // An unset or empty variable falls back to the local default.
            TDBConnector_Odbc c = new TDBConnector_Odbc(string.IsNullOrEmpty(cs)
                ? "Driver={PostgreSQL Unicode};Server=127.0.0.1;Port=5432;Database=ghost;Uid=ghost;Pwd=ghost;" : cs);
            c.Open();
            return c;
        }

        [Fact]
        public void SubclassExecutesAndQueries()
        {
            TDBConnector_Odbc c = Connect();
            TVehicleDB db = new TVehicleDB(c);
            try
            {
                // A TEMP table lasts only for this session, so closing the connection leaves
                // nothing behind.
                db.Exec("CREATE TEMP TABLE vehicle (id int PRIMARY KEY, plate varchar(10))");
                db.Exec("INSERT INTO vehicle VALUES (1, 'ABC-123'), (2, 'XYZ-789')");
                DataTable t = db.Query("SELECT plate FROM vehicle WHERE id = 2");
                Assert.Equal(1, t.Rows.Count);
                Assert.Equal("XYZ-789", t.Rows[0]["plate"]);
            }
            finally { c.Close(); }
        }

        [Fact]
        public void FailingStatementComesBackAsTDBExceptionOdbc()
        {
            TDBConnector_Odbc c = Connect();
            try
            {
                // Assert.Throws demands exactly TDBException_Odbc; the result is held as the base
                // type to read its common fields.
                TDBException e = Assert.Throws<TDBException_Odbc>(() => new TVehicleDB(c).Query("SELEC 1"));
                Assert.Equal("SELEC 1", e.SQLString);
                Assert.Contains("syntax error", e.Message);
                // These code values are what the wrapper reports for this failure, and they are
                // pinned exactly.
                Assert.Equal(EDBExceptionCode.ConnectionFail, e.ErrCode);
                Assert.Equal(-2146232009, e.SourceErrCode);
            }
            finally { c.Close(); }
        }
    }
}
