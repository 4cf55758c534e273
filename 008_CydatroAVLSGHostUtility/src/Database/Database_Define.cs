using System.Data.SqlClient;
using System.Data.OleDb;
using System.Data.Odbc;

namespace Cydatro.AVLS.GHost.Utility.Database
{
    #region enum

    /// <summary>
    /// 資料庫的exception代碼
    /// </summary>
    public enum EDBExceptionCode
    {
        /// <summary>
        /// 未知錯誤
        /// </summary>
        UnknowError = 0,

        /// <summary>
        /// 開啟連線失敗
        /// </summary>
        ConnectionFail = 1,

        /// <summary>
        /// 語法錯誤
        /// </summary>
        SyntaxError =2,

        /// <summary>
        /// 登入失敗
        /// </summary>
        LoginFail=3,

        /// <summary>
        /// 資料庫不存在
        /// </summary>
        DBNotExist = 4,

        /// <summary>
        /// 資料庫Server不存在
        /// </summary>
        DBServerNotExist =5,

        /// <summary>
        /// 資料已經存在了
        /// </summary>
        DataExist = 6,

        /// <summary>
        /// 違反PK restraint
        /// </summary>
        keyDuplicate = 7
    }

    /// <summary>
    /// 資料庫類型列舉
    /// </summary>
    public enum EDBType
    {
        /// <summary>
        /// MSSql
        /// </summary>
        MSsql,

        /// <summary>
        /// OleDb
        /// </summary>
        oleDb,

        /// <summary>
        /// odbc
        /// </summary>
        odbc
    }    

    /// <summary>
    /// 輸出檔案的格式名稱
    /// </summary>
    public enum EExportFileType
    {
        /// <summary>
        /// 沒有格式
        /// </summary>
        nono,

        /// <summary>
        /// Excel 格式
        /// </summary>
        excel
    }

    #endregion enum
}
