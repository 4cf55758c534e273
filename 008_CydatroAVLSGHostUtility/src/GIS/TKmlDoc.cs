/*
 * Writes a complete KML file: a kml root, then a Document with name, description and seven fixed
 * Style entries, then a Folder holding a LookAt and each child object's Write output. WriteFile
 * creates the target directory when needed, opens an XmlWriter, stores it in FXmlWriter and calls
 * Write. Children are written through that stored writer, not through Write's argument, so they
 * reach the output only when Write runs under WriteFile. Description must be set before writing,
 * because Write calls GetString on it. The children's styleUrl values refer to the Style ids
 * declared here.
 */
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Xml;

namespace Cydatro.AVLS.GHost.Utility.GIS
{
    public class TKmlDoc : TKmlObj
    {
        //屬性宣告
        private XmlWriter FXmlWriter;
        private string FFolderName;
        private string FFolderDescription;
        /// <summary>
        /// This value and FLatitude go into LookAt using the current culture's number format.
        /// </summary>
        private float FLongitude;
        private float FLatitude;

        public float Longitude
        {
            get { return FLongitude; }
            set { FLongitude = value; }
        }

        public float Latitude
        {
            get { return FLatitude; }
            set { FLatitude = value; }
        }

        public string FolderName
        {
            get { return FFolderName; }
            set { FFolderName = value; }
        }

        public string FolderDescription
        {
            get { return FFolderDescription; }
            set { FFolderDescription = value; }
        }

        //內部元件宣告
        private List<TKmlObj> KmlObj = new List<TKmlObj>();

        //方法
        public void add(TKmlObj obj)
        {
            KmlObj.Add(obj);
        }

        public void Clear()
        {
            KmlObj.Clear();
        }

        /// <summary>
        /// Returns false when Write throws, such as on a null Description. Exceptions from
        /// directory creation or XmlWriter.Create are not caught and reach the caller.
        /// </summary>
        public bool WriteFile(string FilePath)
        {
            XmlWriterSettings setting = new XmlWriterSettings();
            // The XML declaration is written, and nesting is indented by one space.
            setting.OmitXmlDeclaration = false;
            setting.Indent = true;
            setting.IndentChars = " ";

            // Path.GetDirectoryName returns an empty string for a bare file name, and
            // no directory needs to be created in that case.
            string dirName = Path.GetDirectoryName(FilePath);
            if (!string.IsNullOrEmpty(dirName) && !Directory.Exists(dirName))
            {
                Directory.CreateDirectory(dirName);
            }

            FXmlWriter = XmlWriter.Create(FilePath, setting);
            try
            {
                Write(FXmlWriter);      //輸出
                // Closing flushes the buffered output to the file.
                FXmlWriter.Close();
            }
            catch
            {
                // The writer is closed on failure, and the partly written file is left on disk.
                FXmlWriter.Close();
                return false;
            }

            return true;
        }

        public override void Write(XmlWriter Writer)
        {
            Writer.WriteStartDocument();
            // The root uses an empty prefix with the namespace URI passed here.
            Writer.WriteStartElement("", "kml", "http://earth.google.com/kml/2.2");
            {
                Writer.WriteStartElement("Document");
                {
                    Writer.WriteElementString("name", FName);
                    Writer.WriteElementString("open", "1");
                    // The description lines are joined with "<br/>". WriteElementString escapes
                    // the markup, so it is stored as text such as "&lt;br/&gt;".
                    Writer.WriteElementString("description", FDescription.GetString());

                    //向量
                    Writer.WriteStartElement("Style");              //向量1
                    {
                        Writer.WriteAttributeString("id", "downArrowIcon");
                        Writer.WriteStartElement("IconStyle");      //圖示
                        {
                            Writer.WriteStartElement("Icon");       //圖檔
                            {
                                Writer.WriteElementString("href", @"http://maps.google.com/mapfiles/kml/pal4/icon28.png");
                            }
                            Writer.WriteEndElement();

                        }
                        Writer.WriteEndElement();
                    }
                    Writer.WriteEndElement();

                    Writer.WriteStartElement("Style");              //向量2
                    {
                        Writer.WriteAttributeString("id", "default");
                        Writer.WriteStartElement("LineStyle");      //樣式
                        {
                            // In the aabbggrr order this is alpha ff, blue ff, green 00 and red
                            // 00: an opaque blue line, 4 wide.
                            Writer.WriteElementString("color", "ffff0000");   //轉換16進位時，格式為#aabbggrr
                            Writer.WriteElementString("width", "4");
                        }
                        Writer.WriteEndElement();
                    }
                    Writer.WriteEndElement();

                    Writer.WriteStartElement("Style");              //向量3
                    {
                        Writer.WriteAttributeString("id", "man");
                        Writer.WriteStartElement("IconStyle");      //圖示
                        {
                            Writer.WriteStartElement("Icon");       //圖檔
                            {
                                Writer.WriteElementString("href", @"http://maps.google.com/mapfiles/kml/shapes/man.png");
                            }
                            Writer.WriteEndElement();
                        }
                        Writer.WriteEndElement();
                    }
                    Writer.WriteEndElement();

                    Writer.WriteStartElement("Style");              //向量4
                    {
                        Writer.WriteAttributeString("id", "caution");
                        Writer.WriteStartElement("IconStyle");      //圖示
                        {
                            Writer.WriteStartElement("Icon");       //圖檔
                            {
                                Writer.WriteElementString("href", @"http://maps.google.com/mapfiles/kml/shapes/caution.png");
                            }
                            Writer.WriteEndElement();
                        }
                        Writer.WriteEndElement();
                    }
                    Writer.WriteEndElement();

                    Writer.WriteStartElement("Style");              //向量5
                    {
                        Writer.WriteAttributeString("id", "pushpin_yellow");
                        Writer.WriteStartElement("IconStyle");      //圖示
                        {
                            Writer.WriteStartElement("Icon");       //圖檔
                            {
                                Writer.WriteElementString("href", @"http://maps.google.com/mapfiles/kml/pushpin/ylw-pushpin.png");
                            }
                            Writer.WriteEndElement();
                        }
                        Writer.WriteEndElement();
                    }
                    Writer.WriteEndElement();

                    Writer.WriteStartElement("Style");              //向量6
                    {
                        Writer.WriteAttributeString("id", "pushpin_green");
                        Writer.WriteStartElement("IconStyle");      //圖示
                        {
                            Writer.WriteStartElement("Icon");       //圖檔
                            {
                                Writer.WriteElementString("href", @"http://maps.google.com/mapfiles/kml/pushpin/grn-pushpin.png");
                            }
                            Writer.WriteEndElement();
                        }
                        Writer.WriteEndElement();
                    }
                    Writer.WriteEndElement();

                    Writer.WriteStartElement("Style");              //向量7
                    {
                        Writer.WriteAttributeString("id", "pushpin_red");
                        Writer.WriteStartElement("IconStyle");      //圖示
                        {
                            Writer.WriteStartElement("Icon");       //圖檔
                            {
                                Writer.WriteElementString("href", @"http://maps.google.com/mapfiles/kml/pushpin/red-pushpin.png");
                            }
                            Writer.WriteEndElement();
                        }
                        Writer.WriteEndElement();
                    }
                    Writer.WriteEndElement();

                    Writer.WriteStartElement("Folder");
                    {
                        Writer.WriteElementString("name", FFolderName);
                        Writer.WriteElementString("description", FFolderDescription);

                        // LookAt centers the initial view on Longitude/Latitude at ground level,
                        // with a range of 1000 meters.
                        Writer.WriteStartElement("LookAt");
                        {
                            Writer.WriteElementString("longitude", FLongitude.ToString());
                            Writer.WriteElementString("latitude", FLatitude.ToString());
                            Writer.WriteElementString("altitude", "0");
                            Writer.WriteElementString("range", "1000");                       
                        }
                        Writer.WriteEndElement();


                        // Each child's Write is called in the order the children were added.
                        KmlObj.ForEach(ObjectWrite);    //輸出下屬XML
                    }
                    Writer.WriteEndElement();
                }
                Writer.WriteEndElement();
            }
            Writer.WriteEndElement();
        }

        /// <summary>
        /// When no writer has been stored yet, the child is skipped.
        /// </summary>
        private void ObjectWrite(TKmlObj obj)
        {
            if (FXmlWriter != null) obj.Write(FXmlWriter);
        }
    }
}
