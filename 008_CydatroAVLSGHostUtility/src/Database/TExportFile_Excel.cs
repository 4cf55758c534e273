/*
 * Collects DataTables as text-only copies and writes each one as a worksheet of an Excel workbook
 * through the Jet OLE DB provider. InputData converts a table and queues it. SaveFile opens one
 * connection on the target path, runs WriteTable for each queued table in order, then closes that
 * connection. Queued tables stay in the list after saving until ClearTable is called, so a second
 * SaveFile writes them again.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Data.SqlClient;

namespace Cydatro.AVLS.GHost.Utility.Database
{
    public class TExportFile_Excel : TExportFile
    {
        private const string ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;"
                                + "Extended Properties=Excel 8.0;";

        public TExportFile_Excel()
        {
            FFileType = EExportFileType.excel;
        }

        /// <summary>
        /// DataColumnCollection.Add(name) creates string columns, and each cell is stored as its
        /// ToString (DBNull becomes an empty string). The copy therefore has only string columns,
        /// and WriteTable maps every column to VARCHAR.
        /// </summary>
        private DataTable ConvertTable(DataTable aTable)
        {
            DataTable newTable = new DataTable();
            newTable.TableName = aTable.TableName;
            
            //複製所有Column
            for (int i = 0; i < aTable.Columns.Count; i++)
            {
                newTable.Columns.Add(aTable.Columns[i].ColumnName);
            }

            //複製所有Row，至少需要有一行Column
            for (int i = 0; i < aTable.Rows.Count; i++)
            {
                object[] row = new object[aTable.Columns.Count];
                for (int j = 0; j < aTable.Columns.Count; j++)
                {
                    row[j] = aTable.Rows[i][j].ToString();
                }

                // Rows added this way are in the Added state, which is what lets the adapter's
                // Update in WriteTable insert each one.
                newTable.Rows.Add(row);
            }

            return newTable;
        }

        public override void InputData(DataTable aTable)
        {
            DataTable newTable = ConvertTable(aTable);
            FDataBase.Add(newTable);
        }

        public override void SaveFile(string FilePathName)
        {
            // An empty path writes nothing and raises no exception.
            if (FilePathName == "") return;

            OleDbConnection Conn;
            // If the workbook cannot be opened, SaveFile returns without writing and without
            // raising an exception.
            if (!CreateFile(FilePathName, out Conn)) return;

            try
            {
                // Tables are written in the order they were added. An exception from one table
                // ends the loop but leaves the earlier sheets written, and the finally block still
                // closes the connection.
                for (int i = 0; i < FDataBase.Count; i++)
                {
                    WriteTable(FDataBase[i], Conn);
                }
            }
            finally
            {
                Conn.Close();
                Conn.Dispose();
                Conn = null;
            }
        }

        /// <summary>
        /// Returns false when Open throws, and swallows that exception. Conn is assigned in either
        /// case.
        /// </summary>
        private bool CreateFile(string FilePathName, out OleDbConnection Conn)
        {
            string ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;"
                                    + "Extended Properties=Excel 8.0;"
                                    + "Data Source=" + FilePathName + ";";

            Conn = new OleDbConnection(ConnectionString);
            try
            {
                Conn.Open();
            }
            catch
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Deletes every closing bracket before wrapping the name, so "Sheet]1" becomes "[Sheet1]".
        /// </summary>
        private static string QuoteName(string Name)
        {
            return "[" + Name.Replace("]", "") + "]";
        }

        /// <summary>
        /// For a table "Cars" with columns Id and Name, this builds " CREATE TABLE [Cars] ( [Id]
        /// VARCHAR, [Name] VARCHAR)" and "Insert into [Cars]([Id], [Name]) Values (?, ?)".
        /// </summary>
        private void WriteTable(DataTable aTable, OleDbConnection Conn)
        {
            string SQLCreate = " CREATE TABLE " + QuoteName(aTable.TableName) + " ( ";
            string SQLValue = " Values (";
            for (int i = 0; i < aTable.Columns.Count; i++)
            {
                if (i > 0)
                {
                    SQLCreate += ", ";
                    SQLValue += ", ";
                }

                string Type = "";
                // The Jet column type comes from the CLR type name: DateTime maps to Date and
                // everything else maps to VARCHAR.
                switch (aTable.Columns[i].DataType.Name)
                {
                    case "String":
                        Type = "VARCHAR";
                        break;
                    case "DateTime":
                        Type = "Date";
                        break;
                    default:
                        Type = "VARCHAR";
                        break;
                }

                SQLCreate += QuoteName(aTable.Columns[i].ColumnName) + " " + Type;
                // Positional placeholders, so column names with spaces or symbols stay valid.
                SQLValue += "?";
            }
            SQLCreate += ")";
            SQLValue += ")";

            OleDbCommand myCommand = new OleDbCommand(SQLCreate, Conn);
            // A CREATE failure, such as a duplicate sheet name, is passed to the caller; SaveFile
            // closes the shared connection.
            myCommand.ExecuteNonQuery();

            string SqlCmd = "Insert into " + QuoteName(aTable.TableName) + "(";
            for (int i = 0; i < aTable.Columns.Count; i++)
            {
                if (i > 0)
                {
                    SqlCmd += ", ";                    
                }
                SqlCmd += QuoteName(aTable.Columns[i].ColumnName);                
            }
            SqlCmd += ")";
            SqlCmd += SQLValue;

            OleDbCommand cmd = new OleDbCommand(SqlCmd, Conn);
            // OLE DB binds the ? markers by position, so parameters are added in column order.
            // Each name is used only to look the parameter up and to set SourceColumn, which feeds
            // each row's value into the parameter during Update.
            for (int i = 0; i < aTable.Columns.Count; i++)
            {
                string par = "@" + aTable.Columns[i].ColumnName;
                cmd.Parameters.Add(par, OleDbType.VarWChar);
                cmd.Parameters[par].SourceColumn = aTable.Columns[i].ColumnName;
            }

            OleDbDataAdapter adpter = new OleDbDataAdapter();
            adpter.InsertCommand = cmd;

            // Update runs InsertCommand once for each row in the Added state.
            adpter.Update(aTable);
        }
    }
}
