/*
 * Abstract base for exporters that gather DataTables in a list and write them all out as one file.
 * Subclasses set FFileType and define how a table is added and how the file is saved.
 */
using System.Collections.Generic;
using System.Data;

namespace Cydatro.AVLS.GHost.Utility.Database
{
    public abstract class TExportFile
    {
        protected List<DataTable> FDataBase;
        protected EExportFileType FFileType;
        public abstract void InputData(DataTable aTable);
        public abstract void SaveFile(string FilePathName);

        public TExportFile()
        {
            FDataBase = new List<DataTable>();
        }

        public EExportFileType FileType
        {
            get { return FFileType; }
        }

        public int TableCount
        {
            get { return FDataBase.Count; }
        }

        public void ClearTable()
        {
            FDataBase.Clear();
        }
    }
}
