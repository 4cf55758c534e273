/*
 * Runs SQL text against SQL Server, OLE DB or ODBC connections and turns provider exceptions into
 * TDBException subclasses that carry a shared error code. A TDBConnector subclass builds the
 * provider connection and opens it. A TDBExe subclass holds that connector and sends SQL through
 * the static TDatabase helpers, which pick the command type from the connector's EDBType. When a
 * call fails with a DbException, GetInstance picks the subclass from the exception's runtime type,
 * and that subclass maps provider error numbers to an EDBExceptionCode. The helpers never open the
 * connection, so the connector must be opened first.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Data.OleDb;
using System.Data.Odbc;
using System.Data.Common;

namespace Cydatro.AVLS.GHost.Utility.Database
{
    /// <summary>
    /// 資料錯誤異常
    /// </summary>
    public class TDBException : System.Exception
    {
        /// <summary>
        /// 資料異常處理
        /// </summary>
        /// <param name="ex"></param>
        /// <param name="sqlstr"></param>
        /// <returns></returns>
        public static TDBException GetInstance(DbException ex, String sqlstr)
        {
            // Dispatch is by the exception's runtime type, tested in this order. Any other
            // DbException yields null, and the TDBExe callers then rethrow the original exception
            // unchanged.
            if (ex is SqlException)
            {
                return new TDBException_MSsql(ex, sqlstr);
            }
            else if (ex is OleDbException)
            {
                return new TDBException_Ole(ex, sqlstr);
            }
            else if (ex is OdbcException)
            {
                return new TDBException_Odbc(ex, sqlstr);
            }
            else
                return null;
        }

        /// <summary>
        /// 內部的SQL異常類型
        /// </summary>
        protected DbException FBase;
        /// <summary>
        /// 錯誤碼
        /// </summary>
        protected EDBExceptionCode FErrCode;
        /// <summary>
        /// 來源錯誤碼
        /// </summary>
        protected int FSourceErrCode;
        /// <summary>
        /// SQL字串
        /// </summary>
        protected String FSQLString;

        /// <summary>
        /// 取得錯誤碼
        /// </summary>
        /// <returns></returns>
        protected virtual EDBExceptionCode GetDBExceptionCode()
        {
            // Base fallback: without a provider subclass the code is always UnknowError. Each
            // subclass overrides this with its own mapping of the wrapped exception.
            return EDBExceptionCode.UnknowError;
        }
        /// <summary>
        /// 取得錯誤碼
        /// </summary>
        public virtual EDBExceptionCode ErrCode
        {
            get
            {
                return this.GetDBExceptionCode();
            }
        }
        /// <summary>
        /// 內部SQl錯誤代碼
        /// </summary>
        public int SourceErrCode
        {
            get
            {
                // Reads the ErrorCode of the wrapped provider exception, so it needs FBase to be
                // set, which only the (DbException, String) constructor does.
                return this.FBase.ErrorCode;
            }
        }
        /// <summary>
        /// 取得SQLString
        /// </summary>
        public String SQLString
        {
            get
            {
                return FSQLString;
            }
        }
        /// <summary>
        /// 取得Exception的錯誤訊息
        /// </summary>
        public override string Message
        {
            get
            {
                // Falls back to an empty string when no provider exception is wrapped, as with the
                // (String, EDBExceptionCode) constructor. In that case the text passed in can only
                // be read through SQLString.
                if (FBase != null && FBase.Message != null)
                        return FBase.Message;
                    else
                        return "";
                }
        }

        /// <summary>
        /// Wraps a provider exception together with the SQL text that caused it. For connection
        /// failures TDBConnector.Open passes the fixed text "DB open fail" here in place of SQL.
        /// </summary>
        public TDBException(DbException Exception, String sqlstr)
        {
            this.FBase = Exception;
            this.FSQLString = sqlstr;
        }

        /// <summary>
        /// Used when there is no provider exception to wrap, such as when Open finds the connection
        /// still not open afterwards; FBase stays null.
        /// </summary>
        public TDBException(String sqlstr, EDBExceptionCode Code)
        {
            this.FSQLString = sqlstr;
            this.FErrCode = Code;
        }
    }
    /// <summary>
    /// Microsoft SQL Server 的異常處理
    /// </summary>
    public class TDBException_MSsql : TDBException
    {
        public TDBException_MSsql(DbException ex, String sqlstr)
            : base(ex, sqlstr)
        {            
        }

        public override EDBExceptionCode ErrCode
        {
            get
            {
                return GetDBExceptionCode();
            }
        }
        protected override EDBExceptionCode GetDBExceptionCode()
        {
            // The cast holds because GetInstance creates this class only for a SqlException, and
            // Open only when the connector's type is MSsql.
            SqlException myBase = (SqlException)FBase;
            Int32 num = myBase.ErrorCode;
            // Two-level lookup: the provider-wide ErrorCode must equal the single value below, and
            // only then is the server error Number inspected. E.g. a matching ErrorCode with
            // Number 544 gives keyDuplicate, while any other ErrorCode gives UnknowError whatever
            // the Number.
            switch (num)
            {
                case -2146232060:
                    num = myBase.Number;
                    switch (num)
                    {
                        // Numbers 10054, 121, 53 and also 1231 all map to ConnectionFail, whereas
                        // 2 is reported separately as DBServerNotExist.
                        case 10054:
                        case 121:
                        case 53:
                            //Server 不存在
                            return EDBExceptionCode.ConnectionFail;
                        case 2:
                            return EDBExceptionCode.DBServerNotExist;
                        case 1231:
                            return EDBExceptionCode.ConnectionFail;
                        case 4060:
                            return EDBExceptionCode.DBNotExist;
                        case 544:
                            return EDBExceptionCode.keyDuplicate;
                        case 512:
                            return EDBExceptionCode.DataExist;
                        case 18456:
                            return EDBExceptionCode.LoginFail;
                        case 170:
                            return EDBExceptionCode.SyntaxError;
                        case 102:
                            //語法錯誤
                            return EDBExceptionCode.SyntaxError;
                        // Any other server Number under the matched ErrorCode is UnknowError.
                        default:
                            return EDBExceptionCode.UnknowError;
                    }
                default:
                    return EDBExceptionCode.UnknowError;
            }
        }
    }
    /// <summary>
    /// Odbc的異常處理
    /// </summary>
    public class TDBException_Odbc : TDBException
    {
        public TDBException_Odbc(DbException ex, String sqlstr)
            : base(ex, sqlstr)
        {
        }

        public override EDBExceptionCode ErrCode
        {
            get
            {
                return GetDBExceptionCode();
            }
        }
        protected override EDBExceptionCode GetDBExceptionCode()
        {
            // Only the first entry of the ODBC error collection is examined, so the exception must
            // carry at least one error.
            OdbcException myBase = (OdbcException)FBase;
            switch (myBase.ErrorCode)
            {
                case -2146232009:
                    // Native errors 102 and 170 are the only ones treated as syntax errors. Every
                    // other native error under this ErrorCode, and every other ErrorCode, reports
                    // ConnectionFail, so this class never yields UnknowError.
                    if ((myBase.Errors[0].NativeError == 102) | (myBase.Errors[0].NativeError == 170))
                    {
                        //語法錯誤
                        return EDBExceptionCode.SyntaxError;
                    }
                    else
                        return EDBExceptionCode.ConnectionFail;
                default:
                    //尚未連線
                    return EDBExceptionCode.ConnectionFail;
            }
        }
    }
    /// <summary>
    /// OleDB 異常處理
    /// </summary>
    public class TDBException_Ole : TDBException
    {
        public TDBException_Ole(DbException ex, String sqlstr)
            : base(ex, sqlstr)
        {
        }

        public override EDBExceptionCode ErrCode
        {
            get
            {
                return GetDBExceptionCode();
            }
        }
        protected override EDBExceptionCode GetDBExceptionCode()
        {
            OleDbException myBase = (OleDbException)FBase;
            // The switch reads ErrorCode through the base-typed field. The cast copy above is
            // needed only for the OLE DB Errors collection.
            switch (FBase.ErrorCode)
            {
                case -2147467259:
                    // The first entry's native error is mapped only when more than one error is
                    // attached; with one or zero errors this ErrorCode counts as ConnectionFail.
                    // E.g. two errors whose first NativeError is 512 give DataExist, while a
                    // single error gives ConnectionFail.
                    if (myBase.Errors.Count > 1)
                    {
                        switch (myBase.Errors[0].NativeError)
                        {
                            case 512:
                                return EDBExceptionCode.DataExist;
                            case 544:
                                return EDBExceptionCode.keyDuplicate;
                            case 170:
                                return EDBExceptionCode.SyntaxError;
                            case 102:
                                //語法錯誤
                                return EDBExceptionCode.SyntaxError;
                            default:
                                return EDBExceptionCode.UnknowError;
                        }
                    }
                    else
                        return EDBExceptionCode.ConnectionFail;
                // These two ErrorCode values are mapped directly, without looking at the error
                // collection.
                case -2147217900:
                    //語法錯誤
                    return EDBExceptionCode.SyntaxError;
                case -2147217843:
                    return EDBExceptionCode.LoginFail;
                default:
                    return EDBExceptionCode.UnknowError;
            }
        }
    }
    /// <summary>
    /// 資料庫共用方法
    /// </summary>
    public class TDatabase
    {
        #region "SQLServer操作"
        /// <summary>
        /// SQLServer 查詢資料
        /// </summary>
        /// <param name="sqlstr"></param>
        /// <param name="DBConnection"></param>
        /// <param name="aDataTable"></param>
        internal static void QueryData(String sqlstr, SqlConnection DBConnection, out DataTable aDataTable)
        {
            // Typed wrappers such as this one only upcast the connection and tag it with the
            // matching EDBType. The shared overloads further down do the work.
            TDatabase.QueryData(sqlstr, (DbConnection)DBConnection, EDBType.MSsql, out aDataTable);
        }
        /// <summary>
        /// SQLServer 查詢資料
        /// </summary>
        /// <param name="sqlstr"></param>
        /// <param name="DBConnection"></param>
        /// <param name="DataReader"></param>
        internal static void QueryData(String sqlstr, SqlConnection DBConnection, out DbDataReader DataReader)
        {
            TDatabase.QueryData(sqlstr, (DbConnection)DBConnection, EDBType.MSsql, out DataReader);
        }
        /// <summary>
        /// SQLServer 執行
        /// </summary>
        /// <param name="sqlstr"></param>
        /// <param name="DBConnection"></param>
        internal static void DBExec(String sqlstr, SqlConnection DBConnection)
        {
            TDatabase.DBExec(sqlstr, (DbConnection)DBConnection, EDBType.MSsql);
        }
        #endregion
        #region OleDB的操作
        /// <summary>
        /// OleDB 查詢資料
        /// </summary>
        /// <param name="sqlstr"></param>
        /// <param name="DBConnection"></param>
        /// <param name="aDataTable"></param>
        internal static void QueryData(String sqlstr, OleDbConnection DBConnection, out DataTable aDataTable)
        {
            TDatabase.QueryData(sqlstr, (DbConnection)DBConnection, EDBType.oleDb, out aDataTable);
        }
        /// <summary>
        /// OleDB 查詢資料
        /// </summary>
        /// <param name="sqlstr"></param>
        /// <param name="DBConnection"></param>
        /// <param name="DataReader"></param>
        internal static void QueryData(String sqlstr, OleDbConnection DBConnection, out DbDataReader DataReader)
        {
            TDatabase.QueryData(sqlstr, (DbConnection)DBConnection, EDBType.oleDb, out DataReader);
        }
        /// <summary>
        /// OleDB 執行
        /// </summary>
        /// <param name="sqlstr"></param>
        /// <param name="DBConnection"></param>
        internal static void DBExec(String sqlstr, OleDbConnection DBConnection)
        {
            TDatabase.DBExec(sqlstr, (DbConnection)DBConnection, EDBType.oleDb);
        }
        #endregion
        #region ODBC的操作
        /// <summary>
        /// Odbc
        /// </summary>
        /// <param name="sqlstr"></param>
        /// <param name="DBConnection"></param>
        /// <param name="aDataTable"></param>
        internal static void QueryData(String sqlstr, OdbcConnection DBConnection, out DataTable aDataTable)
        {
            TDatabase.QueryData(sqlstr, (DbConnection)DBConnection, EDBType.odbc, out aDataTable);
        }
        /// <summary>
        /// ODBC
        /// </summary>
        /// <param name="sqlstr"></param>
        /// <param name="DBConnection"></param>
        /// <param name="DataReader"></param>
        internal static void QueryData(String sqlstr, OdbcConnection DBConnection, out DbDataReader DataReader)
        {
            TDatabase.QueryData(sqlstr, (DbConnection)DBConnection, EDBType.odbc, out DataReader);
        }
        /// <summary>
        /// ODBC
        /// </summary>
        /// <param name="sqlstr"></param>
        /// <param name="DBConnection"></param>
        internal static void DBExec(String sqlstr, OdbcConnection DBConnection)
        {
            TDatabase.DBExec(sqlstr, (DbConnection)DBConnection, EDBType.odbc);
        }
        #endregion
        #region 真正要進行查詢的區段
        /// <summary>
        /// 資料庫共用的執行階段
        /// </summary>
        /// <param name="sqlstr"></param>
        /// <param name="DBConnection"></param>
        /// <param name="DBType"></param>
        /// <param name="DataReader"></param>
        internal static void QueryData(string sqlstr, DbConnection DBConnection, EDBType DBType, out DbDataReader DataReader)
        {
            // Precondition: DBType must be MSsql, odbc or oleDb, since a command is created only
            // for those three. DBConnection must already be open, because nothing here opens it.
            DbCommand COM = null;
            switch (DBType)
            {
                case EDBType.MSsql:
                    COM = new SqlCommand();
                    DataReader = null;
                    break;
                case EDBType.odbc:
                    COM = new OdbcCommand();
                    DataReader = null;
                    break;
                case EDBType.oleDb:
                    COM = new OleDbCommand();
                    DataReader = null;
                    break;                
            }
            try
            {
                COM.Connection = DBConnection;
                COM.CommandText = sqlstr;
                COM.CommandType = CommandType.Text;

                // The command is disposed in finally while the reader it produced is handed back
                // through the out parameter. The caller owns that reader and must close it.
                DataReader = COM.ExecuteReader();
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                COM.Dispose();
            }
        }
        /// <summary>
        /// 資料庫共用的執行階段
        /// </summary>
        /// <param name="sqlstr"></param>
        /// <param name="DBConnection"></param>
        /// <param name="DBType"></param>
        /// <param name="aDataTable"></param>
        internal static void QueryData(string sqlstr, DbConnection DBConnection, EDBType DBType, out DataTable aDataTable)
        {
            DbDataReader tmpDataReader = null;
            // DataTable.Load builds the columns from the reader's schema, so a query that returns
            // no rows still yields a table with its columns and zero rows.
            aDataTable = new DataTable();
            try
            {
                QueryData(sqlstr, DBConnection, DBType, out tmpDataReader);
                if (tmpDataReader != null)
                {
                    aDataTable.Load(tmpDataReader);                    
                    // The reader is closed right after loading, and again in finally; the finally
                    // Close covers the path where Load throws.
                    tmpDataReader.Close();
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                if (tmpDataReader != null)
                    tmpDataReader.Close();
                tmpDataReader = null;
            }
        }
        /// <summary>
        /// 執行指定資料庫指令
        /// </summary>
        /// <param name="sqlstr"></param>
        /// <param name="DBConnection"></param>
        /// <param name="DBType"></param>
        internal static void DBExec(string sqlstr, DbConnection DBConnection, EDBType DBType)
        {
            DbCommand COM = null;
            switch (DBType)
            { 
                case EDBType.MSsql:
                    SqlCommand SqlCom = new SqlCommand();
                    // Each new command is given the provider's default CommandTimeout before it is
                    // used.
                    SqlCom.ResetCommandTimeout();
                    COM = SqlCom;
                    break;
                case EDBType.odbc:
                    OdbcCommand OdbCom = new OdbcCommand();
                    OdbCom.ResetCommandTimeout();
                    COM = OdbCom;
                    break;
                case EDBType.oleDb:
                    OleDbCommand OleCom = new OleDbCommand();
                    OleCom.ResetCommandTimeout();
                    COM = OleCom;
                    break;
            }
            try
            {

                COM.Connection = DBConnection;
                COM.CommandType = CommandType.Text;
                COM.CommandText = sqlstr;
                // The affected-row count returned by ExecuteNonQuery is discarded, so callers
                // cannot tell how many rows changed.
                COM.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                COM.Dispose();
            }
        }
        #endregion
    }
    /// <summary>
    /// 資料庫聯接子
    /// </summary>
    public abstract class TDBConnector
    {
        /// <summary>
        /// 資料庫的聯接方式
        /// </summary>
        protected EDBType FDBType;
        /// <summary>
        /// 聯接
        /// </summary>
        protected DbConnection FConn;
        /// <summary>
        /// 取得連接
        /// </summary>
        public System.Data.Common.DbConnection Conn
        {
            get { return FConn; }
        }
        /// <summary>
        /// 取得DB聯接方式
        /// </summary>
        public EDBType DBType
        {
            get { return FDBType; }
        }
        /// <summary>
        /// 進行開啟聯接
        /// </summary>
        public void Open()
        {
            try
            {
                // Only the Broken and Closed states trigger an open. A Broken connection is closed
                // first so that Open starts from Closed, and states such as Open or Connecting are
                // left as they are.
                switch (FConn.State)
                {
                    case ConnectionState.Broken:
                        FConn.Close();
                        FConn.Open();
                        break;
                    case ConnectionState.Closed:
                        FConn.Open();
                        break;
                }
                // Any state other than Open after the switch, such as still Connecting, is
                // reported as ConnectionFail. This TDBException is not a DbException, so it passes
                // the catch below unchanged.
                if (FConn.State != ConnectionState.Open)
                {
                    throw new TDBException("DB Can not open", EDBExceptionCode.ConnectionFail);
                }
            }
            catch (DbException ex)
            {
                // Provider failures during open are wrapped in the subclass that matches the
                // connector's type, with "DB open fail" in place of SQL text, so callers can read
                // ErrCode as they do for query errors.
                switch (FDBType)
                {
                    case EDBType.MSsql:
                        throw new TDBException_MSsql(ex, "DB open fail");
                    case EDBType.odbc:
                        throw new TDBException_Odbc(ex, "DB open fail");
                    case EDBType.oleDb:
                        throw new TDBException_Ole(ex, "DB open fail");
                    default:
                        break;
                }
            }
            
        }
        /// <summary>
        /// 進行關閉聯接
        /// </summary>
        public void Close()
        {
            try
            {
                // Close and Dispose share one try, and any exception from either is discarded, so
                // this method never throws. If Close fails, Dispose is skipped.
                FConn.Close();
                FConn.Dispose();
            }
            catch (Exception)
            {
            }
        }
    }
    /// <summary>
    /// Microsoft SQL Server的資料庫聯接子
    /// </summary>
    public class TDBConnector_MSsql : TDBConnector
    {
        public struct SConnectSetting
        {
            public String IP;
            public String DBName;
            public String ID;
            public String Password;
        }
        /// <summary>
        /// 建構函式
        /// </summary>
        /// <param name="ConnectSettion"></param>
        public TDBConnector_MSsql(SConnectSetting ConnectSettion)
            : base() 
        {
            FDBType = EDBType.MSsql;

            // Builds a SQL Server authentication connection string: IP becomes the data source and
            // DBName the initial catalog. Integrated security is turned off so that ID and
            // Password are used. The connection is only created here, not opened, so Open must be
            // called before use.
            SqlConnectionStringBuilder myCSB = new SqlConnectionStringBuilder();
            myCSB.DataSource = ConnectSettion.IP;
            myCSB.IntegratedSecurity = false;
            myCSB.UserID = ConnectSettion.ID;
            myCSB.Password = ConnectSettion.Password;
            myCSB.InitialCatalog = ConnectSettion.DBName;
            String connectStr = myCSB.ConnectionString;
            FConn = new SqlConnection(connectStr);
        }

    }
    /// <summary>
    /// Odbc的資料庫聯接子
    /// </summary>
    public class TDBConnector_Odbc : TDBConnector
    {
        /// <summary>
        /// 建構函式
        /// </summary>
        /// <param name="ConnectString"></param>
        public TDBConnector_Odbc(String ConnectString)
            : base()
        {
            FDBType = EDBType.odbc;
            // The connection string is passed to the ODBC provider as given, and no connection is
            // opened here; the OLE DB connector below works the same way.
            FConn = new OdbcConnection(ConnectString);            
        }
    }
    /// <summary>
    /// OleDB 資料庫聯接子
    /// </summary>
    public class TDBConnector_OleDb : TDBConnector
    {
        /// <summary>
        /// 連接字串
        /// </summary>
        /// <param name="Connectstring"></param>
        public TDBConnector_OleDb(String Connectstring)
            : base()
        {
            FDBType = EDBType.oleDb;
            FConn = new OleDbConnection(Connectstring);
        }
    }
    /// <summary>
    /// 資料庫操作子
    /// </summary>
    public abstract class TDBExe
    {
        /// <summary>
        /// 聯接子
        /// </summary>
        protected TDBConnector FDBConnector;
        /// <summary>
        /// 使用聯接器版本的建構函式
        /// </summary>
        /// <param name="DBConnector"></param>
        public TDBExe(TDBConnector DBConnector)
        {
            // The connector is stored as given and shared with whoever created it. Its connection
            // must be opened through it before Execution, QueryData or GetDataReader run.
            FDBConnector = DBConnector;
        }
        /// <summary>
        /// 執行指令
        /// </summary>
        /// <param name="sql"></param>
        protected void Execution(String sql)
        {
            try
            {
                TDatabase.DBExec(sql, FDBConnector.Conn, FDBConnector.DBType);
            }
            catch (Exception ex)
            {
                // Provider errors from SQL Server, OLE DB or ODBC are rethrown as the matching
                // TDBException carrying the SQL text. Any other DbException, and every
                // non-database exception, propagates as the original object.
                if (ex is DbException)
                {
                    TDBException tn = TDBException.GetInstance((DbException)ex, sql);
                    if (tn != null)
                        throw tn;
                    else
                        throw ex;
                }
                throw ex;
            }
        }
        /// <summary>
        /// 查詢資料版本
        /// </summary>
        /// <param name="sql"></param>
        /// <returns></returns>
        protected DataTable QueryData(String sql)
        {
            DataTable aTable = new DataTable();
            try
            {
                // The empty table created above is replaced by the one the shared overload creates
                // and fills.
                TDatabase.QueryData(sql, FDBConnector.Conn, FDBConnector.DBType, out aTable);
            }
            catch (Exception ex)
            {
                if (ex is DbException)
                {
                    TDBException tn = TDBException.GetInstance((DbException)ex, sql);
                    if (tn != null)
                        throw tn;
                    else
                        throw ex;
                }
                    throw ex;                
            }
            return aTable;
        }
        /// <summary>
        /// 取得DataReader
        /// </summary>
        /// <param name="sql"></param>
        /// <returns></returns>
        protected DbDataReader GetDataReader(String sql)
        {
            DbDataReader GetDataReader;
            // Unlike Execution and QueryData, errors here are not translated into TDBException.
            // The returned reader stays open on the connection until the caller closes it.
            TDatabase.QueryData(sql, FDBConnector.Conn, FDBConnector.DBType, out GetDataReader);
            return GetDataReader;
        }
    }
}
