/*
 * Writes one Placemark with a name, a description, a style chosen by icon, and a ground-clamped
 * point.
 */
using System.Globalization;
using System.Text;
using System.Xml;

namespace Cydatro.AVLS.GHost.Utility.GIS
{
    public class TKmlPoint : TKmlObj
    {
        //屬性宣告        
        private float FLongitude;
        private float FLatitude;
        /// <summary>
        /// The icon defaults to man. Its name, prefixed with "#", becomes the styleUrl, so it must
        /// match a Style id declared in TKmlDoc.
        /// </summary>
        private EKMLIcon FKMLIcon = EKMLIcon.man;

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

        public EKMLIcon KMLIcon
        {
            get { return FKMLIcon; }
            set { FKMLIcon = value; }
        }

        //方法
        public override void Write(XmlWriter Writer)
        {
            Writer.WriteStartElement("Placemark");
            {
                Writer.WriteElementString("name", FName);
                // Description must be set first; GetString is called on it directly.
                Writer.WriteElementString("description", FDescription.GetString());
                Writer.WriteElementString("styleUrl", "#" + FKMLIcon.ToString());
                Writer.WriteElementString("altitudeMode", "clampToGround");

                Writer.WriteStartElement("Point");
                {
                    // Longitude comes first, then latitude, with altitude 0. Invariant culture
                    // keeps the decimal point a period.
                    Writer.WriteElementString("coordinates", FLongitude.ToString(CultureInfo.InvariantCulture) + "," + FLatitude.ToString(CultureInfo.InvariantCulture) + ",0");
                }
                Writer.WriteEndElement();
            }
            Writer.WriteEndElement();
        }
    }
}
