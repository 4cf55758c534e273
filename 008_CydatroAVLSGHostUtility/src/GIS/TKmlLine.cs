/*
 * Writes a Placemark whose LineString joins the stored points in insertion order, using the
 * "#default" line style that TKmlDoc declares. Only each point's longitude and latitude are used;
 * no description is written.
 */
using System.Collections.Generic;
using System.Globalization;
using System.Xml;

namespace Cydatro.AVLS.GHost.Utility.GIS
{
    public class TKmlLine : TKmlObj
    {
        //內部元件宣告
        private List<TKmlPoint> KmlObj = new List<TKmlPoint>();

        //方法
        public void add(TKmlPoint obj)
        {
            KmlObj.Add(obj);
        }

        public void Clear()
        {
            KmlObj.Clear();
        }

        public override void Write(XmlWriter Writer)
        {
            Writer.WriteStartElement("Placemark");
            {
                Writer.WriteElementString("name", FName);
                Writer.WriteElementString("styleUrl", "#default");
               
                Writer.WriteStartElement("LineString");
                {
                    Writer.WriteElementString("altitudeMode", "clampToGround");
                    Writer.WriteElementString("tessellate", "0");
                    Writer.WriteElementString("coordinates", GetLineStr());
                }
                Writer.WriteEndElement();
            }
            Writer.WriteEndElement();
        }

        /// <summary>
        /// Each point adds "lon,lat,0 " in invariant culture. Two points give "121.5,25.03,0
        /// 121.6,25.04,0 ", with a trailing space; an empty list gives an empty string.
        /// </summary>
        private string GetLineStr()
        {
            string Str = "";

            for (int i = 0; i < KmlObj.Count; i++)
            {
                Str += KmlObj[i].Longitude.ToString(CultureInfo.InvariantCulture) + "," + KmlObj[i].Latitude.ToString(CultureInfo.InvariantCulture) + ",0 ";
            }

            return Str;
        }
    }
}
