/*
 * Base class for KML elements: a name, a description made of lines, and a Write method that each
 * subclass implements. TKMlStringList stores those lines and joins them for output.
 */
using System.Collections.Generic;
using System.Xml;

namespace Cydatro.AVLS.GHost.Utility.GIS
{
    public abstract class TKmlObj
    {
        //屬性宣告
        protected string FName;
        protected TKMlStringList FDescription;

        public TKMlStringList Description
        {
            get { return FDescription; }
            set { FDescription = value; }
        }

        public string Name
        {
            get { return FName; }
            set { FName = value; }
        }

        //XML產生方法
        public abstract void Write(XmlWriter Writer);
    }

    public class TKMlStringList
    {
        private List<string> FDataBase = new List<string>();

        /// <summary>
        /// Adds the array entries in order; a null array throws in foreach.
        /// </summary>
        public TKMlStringList(string[] data)
        {
            foreach (string str in data)
            {
                add(str);
            }
        }

        public void add(string str)
        {
            FDataBase.Add(str);
        }

        public void clear()
        {
            FDataBase.Clear();
        }

        /// <summary>
        /// Puts "&lt;br/&gt;" between entries but not after the last one. ["a","b"] gives
        /// "a&lt;br/&gt;b", and an empty list gives "".
        /// </summary>
        public string GetString()
        {
            string Data = "";

            for (int i = 0; i < FDataBase.Count; i++)
            {
                Data += FDataBase[i];
                if (i < FDataBase.Count - 1) Data += "<br/>";
            }

            return Data;
        }
    }
}
