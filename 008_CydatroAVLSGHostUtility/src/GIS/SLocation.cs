/*
 * Holds a geographic point as longitude and latitude doubles.
 */
using System;

namespace Cydatro.AVLS.GHost.Utility.GIS
{
    public struct SLocation
    {
        public Double Longitude;

        public Double Latitude;
    }
}
