/*
 * Tests KML output and the GIS maths helpers. KmlTests writes a document with two placemarks and a
 * line to a temporary directory, reloads it with XmlDocument and checks nodes by XPath in the KML
 * 2.2 namespace. GisMathsTests feeds fixed shapes and coordinates to point-in-polygon, polyline
 * distance, scaled positions, great-circle distance, datum conversion, NMEA parsing and time-zone
 * lookup. Every expected result is worked out by hand.
 */
using System;
using System.Drawing;
using System.IO;
using System.Xml;
using Cydatro.AVLS.GHost.Utility.GIS;
using Xunit;

namespace GHost.Tests.Utility
{
    public class KmlTests
    {
        static TKmlPoint Point(string name, float lon, float lat, EKMLIcon icon)
        {
            // The two description lines are expected to come out joined by <br/>, as the check on
            // the first placemark shows.
            return new TKmlPoint { Name = name, Longitude = lon, Latitude = lat, KMLIcon = icon, Description = new TKMlStringList(new[] { name, "speed 40" }) };
        }

        [Fact]
        public void DocumentWithPointsAndALineReadsBackAsKml()
        {
            // A unique directory per run; the test does not create it, so WriteFile is expected to
            // create it.
            string dir = Path.Combine(Path.GetTempPath(), "kml-" + Guid.NewGuid().ToString("N"));
            string file = Path.Combine(dir, "track.kml");
            TKmlDoc doc = new TKmlDoc { Name = "Track", Description = new TKMlStringList(new[] { "car 1" }), FolderName = "Day", FolderDescription = "2026-12-15", Longitude = 121.5f, Latitude = 25.25f };
            TKmlPoint start = Point("start", 121.5f, 25.25f, EKMLIcon.pushpin_green);
            TKmlPoint stop = Point("stop", 121.75f, 25.5f, EKMLIcon.caution);
            TKmlLine line = new TKmlLine { Name = "route" };
            line.add(start);
            line.add(stop);
            doc.add(start);
            doc.add(stop);
            doc.add(line);
            Assert.True(doc.WriteFile(file));

            XmlDocument x = new XmlDocument();
            x.Load(file);
            // The directory is deleted right after loading, since XmlDocument keeps the content in
            // memory.
            Directory.Delete(dir, true);
            XmlNamespaceManager ns = new XmlNamespaceManager(x.NameTable);
            ns.AddNamespace("k", "http://earth.google.com/kml/2.2");
            Assert.Equal("Track", x.SelectSingleNode("/k:kml/k:Document/k:name", ns).InnerText);
            Assert.Equal("car 1", x.SelectSingleNode("/k:kml/k:Document/k:description", ns).InnerText);
            XmlNode folder = x.SelectSingleNode("/k:kml/k:Document/k:Folder", ns);
            Assert.Equal("Day", folder.SelectSingleNode("k:name", ns).InnerText);
            Assert.Equal("121.5", folder.SelectSingleNode("k:LookAt/k:longitude", ns).InnerText);
            XmlNodeList marks = folder.SelectNodes("k:Placemark", ns);
            Assert.Equal(3, marks.Count);
            Assert.Equal("start<br/>speed 40", marks[0].SelectSingleNode("k:description", ns).InnerText);
            Assert.Equal("121.75,25.5,0", marks[1].SelectSingleNode("k:Point/k:coordinates", ns).InnerText);
            // Each line vertex is written as lon,lat,0 followed by a space, hence the trailing
            // space.
            Assert.Equal("121.5,25.25,0 121.75,25.5,0 ", marks[2].SelectSingleNode("k:LineString/k:coordinates", ns).InnerText);
            // every style a placemark names is defined in the document, for each icon there is
            foreach (XmlNode mark in marks)
                Assert.NotNull(x.SelectSingleNode("//k:Style[@id='" + mark.SelectSingleNode("k:styleUrl", ns).InnerText.Substring(1) + "']", ns));
            // Every EKMLIcon name must have a style with an icon href, including icons no
            // placemark uses.
            foreach (string icon in Enum.GetNames(typeof(EKMLIcon)))
                Assert.NotNull(x.SelectSingleNode("//k:Style[@id='" + icon + "']/k:IconStyle/k:Icon/k:href", ns));
        }
    }

    public class GisMathsTests
    {
        /// <summary>
        /// A closed 10 x 10 square whose last point repeats the first.
        /// </summary>
        static readonly Point[] Square = { new Point(0, 0), new Point(10, 0), new Point(10, 10), new Point(0, 10), new Point(0, 0) };

        /// <summary>
        /// A corner such as (10,0) counts as inside; (5,-1), just below the bottom edge, is
        /// outside.
        /// </summary>
        [Theory]
        [InlineData(5, 5, true)]
        [InlineData(10, 0, true)]
        [InlineData(15, 5, false)]
        [InlineData(5, -1, false)]
        public void PointInPolygon(int x, int y, bool inside)
        {
            Point p = new Point(x, y);
            Point[] poly = Square;
            Assert.Equal(inside, TGeometry.IsPosInPolygon(ref p, ref poly));
        }

        /// <summary>
        /// The polyline runs (100,100)-(200,100)-(200,200): (150,130) drops onto (150,100) at 30,
        /// vertex 0; (250,150) onto (200,150) at 50, vertex 1; (200,260) lies past the end, so it
        /// meets (200,200) at 60, vertex 2.
        /// </summary>
        [Theory]
        [InlineData(150, 130, 30, 150, 100, 0)]
        [InlineData(250, 150, 50, 200, 150, 1)]
        [InlineData(200, 260, 60, 200, 200, 2)]
        public void DistanceToAPolyline(int x, int y, int dist, int nearX, int nearY, int index)
        {
            Point p = new Point(x, y);
            Point[] line = { new Point(100, 100), new Point(200, 100), new Point(200, 200) };
            Point near;
            int at;
            Assert.Equal(dist, TGeometry.FindPLineDist(ref p, ref line, out near, out at));
            Assert.Equal(new Point(nearX, nearY), near);
            Assert.Equal(index, at);
        }

        [Fact]
        public void ScaledPositionsAndBack()
        {
            // Degrees are scaled by 100000: 121.5 gives 12150000 and 25.25 gives 2525000.
            Assert.Equal(new Point(12150000, 2525000), TGeometry.GetWGS84Pos(121.5f, 25.25f));
            Assert.Equal(new PointF(121.5f, 25.25f), TGeometry.GetCoordinate(12150000, 2525000));
        }

        [Fact]
        public void GreatCircleDistanceOfOneDegree()
        {
            // 6371 km * pi / 180 = 111194.93 m
            Assert.InRange(TUtility.GetDistance(121.5, 25.0, 121.5, 26.0), 111194.9, 111195.0);
        }

        [Fact]
        public void Twd67ToTwd97()
        {
            double x, y;
            TUtility.TransTWD67To97(250000, 2700000, out x, out y);
            // 250000 + 807.8 + 3.8725 + 17.6067; 2700000 - 248.6 + 41.823 + 1.63025
            Assert.Equal(250829.2792, x, 4);
            Assert.Equal(2699794.85325, y, 4);
        }

        /// <summary>
        /// ddmm.mmmm becomes degrees: E12130.00000 is 121 + 30/60 = 121.5 and N2507.40000 is 25 +
        /// 7.4/60 = 25.123333; a plain decimal passes through, and unparsable text gives an empty
        /// string.
        /// </summary>
        [Theory]
        [InlineData("E12130.00000", "121.5")]
        [InlineData("N2507.40000", "25.123333")]
        [InlineData("25.5", "25.5")]
        [InlineData("Nxx", "")]
        public void NmeaCoordinateToDegrees(string nmea, string degrees)
        {
            Assert.Equal(degrees, TUtility.ConvertCoordinate(nmea));
        }

        [Theory]
        [InlineData("Taipei Standard Time", 121.5472412109375, 25.055745117015316)]
        [InlineData("Tokyo Standard Time", 139.691162109375, 35.70470468461301)]
        [InlineData("Nowhere", 0.0, 0.0)]
        public void TimeZoneToLocation(string id, double lon, double lat)
        {
            // Every custom zone gets the same +8 h offset, so the lookup is expected to go by id;
            // an unknown id gives 0,0.
            SLocation l = TZoneLocation.GetLocation(TimeZoneInfo.CreateCustomTimeZone(id, TimeSpan.FromHours(8), id, id));
            Assert.Equal(lon, l.Longitude);
            Assert.Equal(lat, l.Latitude);
        }
    }
}
