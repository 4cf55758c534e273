/*
 * Converts degree-minute coordinate strings to decimal degrees, computes great-circle distances in
 * meters, and applies a linear conversion between two plane coordinate systems.
 */
using System;

namespace Cydatro.AVLS.GHost.Utility.GIS
{
    public static class TUtility
    {
        /// <summary>
        /// After an "E" prefix the next 3 characters are degrees; after an "N" prefix, the next 2.
        /// The rest is minutes. "E12130.00000" gives 121 + 30/60 = 121.5. Strings with no prefix
        /// are parsed whole as degrees. Any failure returns "". Parsing and output both use the
        /// current culture.
        /// </summary>
        public static string ConvertCoordinate(string Coord)
        {
            string Base = null;
            string Degree = "000";
            string Minute = "00.00000";
            double Result = 0.0;
            string Str = "0.0";
            try
            {
                Degree = Coord;

                if (Coord.StartsWith("E"))
                {
                    Base = Coord.Substring(1);
                    Degree = Base.Substring(0, 3);
                    Minute = Base.Substring(3);
                }

                if (Coord.StartsWith("N"))
                {
                    Base = Coord.Substring(1);
                    Degree = Base.Substring(0, 2);
                    Minute = Base.Substring(2);
                }
                
                Result = Convert.ToDouble(Degree) + Convert.ToDouble(Minute) / 60.0;
                Str = Math.Round(Result, 6).ToString();
            }
            catch
            {
                return "";
            }

            return Str;
        }

        /// <summary>
        /// Uses the spherical law of cosines with a radius of 6371 km, then converts the result to
        /// meters.
        /// </summary>
        public static double GetDistance(double Long1, double Lat1, double Long2, double Lat2)
        {
            //角度轉成徑度
            double x1 = Lat1 * Math.PI / 180.0;
            double x2 = Lat2 * Math.PI / 180.0;
            double y1 = Long1 * Math.PI / 180.0;
            double y2 = Long2 * Math.PI / 180.0;
            //地球半徑[公里]
            double radius = 6371.0;
            double Distance = 0.0;

            Distance = Math.Acos(Math.Sin(x1) * Math.Sin(x2) + Math.Cos(x1) * Math.Cos(x2) * (Math.Cos(y2 - y1))) * radius;

            return Distance * 1000.0;
        }

        /// <summary>
        /// Each output adds a constant shift to the input plus small terms proportional to both
        /// input coordinates.
        /// </summary>
        public static void TransTWD67To97(double X67, double Y67, out double X97, out double Y97)
        {
            double a = 0.00001549;
            double b = 0.000006521;

            X97 = X67 + 807.8 + a * X67 + b * Y67;
            Y97 = Y67 - 248.6 + a * Y67 + b * X67;
        }
    }
}
