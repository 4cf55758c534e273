/*
 * Maps a time zone id in the Windows naming scheme to one fixed longitude and latitude pair in
 * decimal degrees. The single method reads only the zone's Id and picks a case by exact string
 * match; offsets and daylight rules play no part. Each call builds a new SLocation, and for an id
 * that no case matches it is returned with nothing set by this code.
 */
using System;

namespace Cydatro.AVLS.GHost.Utility.GIS
{
    /// <summary>
    /// Static with no fields, so calls share no state and can run from any thread at once.
    /// </summary>
    public static class TZoneLocation
    {
        /// <summary>
        /// A null ZoneInfo throws NullReferenceException on the Id read, before any case runs. Only
        /// Id is consulted, so two zones with the same UTC offset can map to far-apart points, and
        /// two ids can share one point.
        /// </summary>
        public static SLocation GetLocation(TimeZoneInfo ZoneInfo)
        {
            // A new instance on each call, so a caller that changes the result never alters later
            // results; fields that no case sets keep whatever SLocation's constructor gives them.
            SLocation aLoc = new SLocation();
            // A C# switch on a string matches by ordinal, case-sensitive equality: "utc" or "Tokyo
            // standard time" match nothing. Ids in another scheme, such as IANA names like
            // "Asia/Tokyo", also fall through. C# rejects duplicate case labels, so no id can
            // appear twice.
            switch (ZoneInfo.Id)
            {
                // Example: an Id of exactly "UTC" sets Longitude 5.24871826171875 and Latitude
                // 52.13854550670474 and leaves the switch. Every case writes both fields and ends
                // with break, which C# requires because one case may not run on into the next.
                case "UTC":
                    aLoc.Longitude = 5.24871826171875;
                    aLoc.Latitude = 52.13854550670474;
                    break;
                // Negative longitude lies west of the prime meridian, as with this case's
                // -7.63275146484375; positive longitude lies east.
                case "Morocco Standard Time":
                    aLoc.Longitude = -7.63275146484375;
                    aLoc.Latitude = 33.597462845626424;
                    break;
                // This latitude, 31.79175, has five decimal places and is shared with the Jordan
                // case, though the two longitudes differ; precision varies from case to case as
                // written.
                case "GMT Standard Time":
                    aLoc.Longitude = -7.09262;
                    aLoc.Latitude = 31.79175;
                    break;
                // Greenwich Standard Time and GMT Standard Time are different ids; GMT Standard
                // Time returns longitude -7.09262, not this case's -0.13183.
                case "Greenwich Standard Time":
                    aLoc.Longitude = -0.13183;
                    aLoc.Latitude = 51.64529;
                    break;
                case "W. Central Africa Standard Time":
                    aLoc.Longitude = 11.689455;
                    aLoc.Latitude = 4.762572;
                    break;
                case "Central European Standard Time":
                    aLoc.Longitude = 18.468017578125;
                    aLoc.Latitude = 43.96119063892024;
                    break;
                case "Romance Standard Time":
                    aLoc.Longitude = 2.4609375;
                    aLoc.Latitude = 48.83579746243093;
                    break;
                case "Central Europe Standard Time":
                    aLoc.Longitude = 20.4345703125;
                    aLoc.Latitude = 44.933696389694674;
                    break;
                case "W. Europe Standard Time":
                    aLoc.Longitude = 4.74609375;
                    aLoc.Latitude = 52.482780222078205;
                    break;
                // Negative latitude lies south of the equator, as here with -17.790535393588964.
                case "South Africa Standard Time":
                    aLoc.Longitude = 31.00341796875;
                    aLoc.Latitude = -17.790535393588964;
                    break;
                case "Jordan Standard Time":
                    aLoc.Longitude = 6.954345703125;
                    aLoc.Latitude = 31.79175;
                    break;
                case "E. Europe Standard Time":
                    aLoc.Longitude = 27.5537109375;
                    aLoc.Latitude = 54.03358633521085;
                    break;
                case "Namibia Standard Time":
                    aLoc.Longitude = 79.9365234375;
                    aLoc.Latitude = 41.42625319507272;
                    break;
                case "Israel Standard Time":
                    aLoc.Longitude = 35.22216796875;
                    aLoc.Latitude = 31.795889640575172;
                    break;
                case "Middle East Standard Time":
                    aLoc.Longitude = 35.50506591796875;
                    aLoc.Latitude = 33.87497640410958;
                    break;
                // This case and the next two, Egypt and GTB, hold the same pair
                // (24.942398071289062, 60.16850004304534). Each case keeps its own copy of the
                // literals, so changing the point for one id leaves the others as they are.
                case "FLE Standard Time":
                    aLoc.Longitude = 24.942398071289062;
                    aLoc.Latitude = 60.16850004304534;
                    break;
                case "Egypt Standard Time":
                    aLoc.Longitude = 24.942398071289062;
                    aLoc.Latitude = 60.16850004304534;
                    break;
                case "GTB Standard Time":
                    aLoc.Longitude = 24.942398071289062;
                    aLoc.Latitude = 60.16850004304534;
                    break;
                case "E. Africa Standard Time":
                    aLoc.Longitude = 36.80419921875;
                    aLoc.Latitude = -1.2358660693342234;
                    break;
                case "Arabic Standard Time":
                    aLoc.Longitude = 44.373779296875;
                    aLoc.Latitude = 33.348884792201694;
                    break;
                case "Arab Standard Time":
                    aLoc.Longitude = 47.4334716796875;
                    aLoc.Latitude = 29.29598055871569;
                    break;
                case "Georgian Standard Time":
                    aLoc.Longitude = 44.7967529296875;
                    aLoc.Latitude = 41.70982942509964;
                    break;
                // Russian and Iran Standard Time share the pair (37.6226806640625,
                // 55.767303495700936); editing one case does not move the other.
                case "Russian Standard Time":
                    aLoc.Longitude = 37.6226806640625;
                    aLoc.Latitude = 55.767303495700936;
                    break;
                case "Iran Standard Time":
                    aLoc.Longitude = 37.6226806640625;
                    aLoc.Latitude = 55.767303495700936;
                    break;
                case "Azerbaijan Standard Time":
                    aLoc.Longitude = 49.74609375;
                    aLoc.Latitude = 40.44694705960048;
                    break;
                case "Armenian Standard Time":
                    aLoc.Longitude = 44.5166015625;
                    aLoc.Latitude = 40.18726672309203;
                    break;
                // At -49.25346477497736 this is the southernmost latitude in the table; all
                // latitudes stay between -90 and 90.
                case "Mauritius Standard Time":
                    aLoc.Longitude = 69.3896484375;
                    aLoc.Latitude = -49.25346477497736;
                    break;
                case "Arabian Standard Time":
                    aLoc.Longitude = 54.42626953125;
                    aLoc.Latitude = 24.442148824865637;
                    break;
                case "Caucasus Standard Time":
                    aLoc.Longitude = 43.65142822265625;
                    aLoc.Latitude = 42.62385465855651;
                    break;
                case "Afghanistan Standard Time":
                    aLoc.Longitude = 69.169921875;
                    aLoc.Latitude = 34.529187069549344;
                    break;
                case "Ekaterinburg Standard Time":
                    aLoc.Longitude = 8.078384399414062;
                    aLoc.Latitude = 50.38925896931487;
                    break;
                case "Pakistan Standard Time":
                    aLoc.Longitude = 73.05221557617188;
                    aLoc.Latitude = 33.70663387044635;
                    break;
                case "West Asia Standard Time":
                    aLoc.Longitude = 69.25506591796875;
                    aLoc.Latitude = 41.31701278537454;
                    break;
                case "Sri Lanka Standard Time":
                    aLoc.Longitude = -93.00544738769531;
                    aLoc.Latitude = 44.9715991458543;
                    break;
                case "India Standard Time":
                    aLoc.Longitude = 88.35479736328125;
                    aLoc.Latitude = 22.579778522819318;
                    break;
                case "Nepal Standard Time":
                    aLoc.Longitude = 85.31845092773438;
                    aLoc.Latitude = 27.69994401852316;
                    break;
                case "Central Asia Standard Time":
                    aLoc.Longitude = 76.16683959960938;
                    aLoc.Latitude = 38.9380483825641;
                    break;
                case "N. Central Asia Standard Time":
                    aLoc.Longitude = -6.4167022705078125;
                    aLoc.Latitude = 54.38415632485394;
                    break;
                case "Myanmar Standard Time":
                    aLoc.Longitude = 96.18461608886719;
                    aLoc.Latitude = 16.865005180909595;
                    break;
                case "North Asia Standard Time":
                    aLoc.Longitude = 92.8729248046875;
                    aLoc.Latitude = 56.01066647040695;
                    break;
                case "SE Asia Standard Time":
                    aLoc.Longitude = 100.5029296875;
                    aLoc.Latitude = 13.864747046142286;
                    break;
                case "North Asia East Standard Time":
                    aLoc.Longitude = 104.30419921875;
                    aLoc.Latitude = 52.278241126812276;
                    break;
                // Signs combine per axis: this case, east and south, has positive longitude
                // 115.828857421875 and negative latitude -32.026706293336126.
                case "W. Australia Standard Time":
                    aLoc.Longitude = 115.828857421875;
                    aLoc.Latitude = -32.026706293336126;
                    break;
                case "China Standard Time":
                    aLoc.Longitude = 116.422119140625;
                    aLoc.Latitude = 39.90973623453719;
                    break;
                // Example: "Taipei Standard Time" returns Longitude 121.5472412109375 and Latitude
                // 25.055745117015316; the "China Standard Time" case above is a separate id with
                // its own pair.
                case "Taipei Standard Time":
                    aLoc.Longitude = 121.5472412109375;
                    aLoc.Latitude = 25.055745117015316;
                    break;
                case "Singapore Standard Time":
                    aLoc.Longitude = 101.69151306152344;
                    aLoc.Latitude = 3.232384338137581;
                    break;
                case "Yakutsk Standard Time":
                    aLoc.Longitude = 129.7437286376953;
                    aLoc.Latitude = 62.04181578751896;
                    break;
                case "Tokyo Standard Time":
                    aLoc.Longitude = 139.691162109375;
                    aLoc.Latitude = 35.70470468461301;
                    break;
                case "Korea Standard Time":
                    aLoc.Longitude = 126.98478698730469;
                    aLoc.Latitude = 37.56417412088097;
                    break;
                case "Cen. Australia Standard Time":
                    aLoc.Longitude = 133.79150390625;
                    aLoc.Latitude = -25.36388227274024;
                    break;
                case "AUS Central Standard Time":
                    aLoc.Longitude = -94.482421875;
                    aLoc.Latitude = 45.158800738352106;
                    break;
                case "AUS Eastern Standard Time":
                    aLoc.Longitude = 149.161376953125;
                    aLoc.Latitude = -35.22767235493584;
                    break;
                case "E. Australia Standard Time":
                    aLoc.Longitude = 153.050537109375;
                    aLoc.Latitude = -27.46928747369202;
                    break;
                case "Vladivostok Standard Time":
                    aLoc.Longitude = 131.923828125;
                    aLoc.Latitude = 43.141078106345866;
                    break;
                case "West Pacific Standard Time":
                    aLoc.Longitude = 144.7119140625;
                    aLoc.Latitude = 13.443052132777558;
                    break;
                // Tasmania and Central Pacific Standard Time return the same pair
                // (147.37060546875, -42.867912483915305).
                case "Tasmania Standard Time":
                    aLoc.Longitude = 147.37060546875;
                    aLoc.Latitude = -42.867912483915305;
                    break;
                case "Central Pacific Standard Time":
                    aLoc.Longitude = 147.37060546875;
                    aLoc.Latitude = -42.867912483915305;
                    break;
                case "New Zealand Standard Time":
                    aLoc.Longitude = 174.70458984375;
                    aLoc.Latitude = -36.82687474287728;
                    break;
                case "Kamchatka Standard Time":
                    aLoc.Longitude = 158.99139404296875;
                    aLoc.Latitude = 55.087799895474085;
                    break;
                // At 179.37103271484375 this is the largest longitude in the table; the smallest
                // is Samoa's -177.5390625, so every longitude stays between -180 and 180.
                case "Fiji Standard Time":
                    aLoc.Longitude = 179.37103271484375;
                    aLoc.Latitude = -16.575655181910115;
                    break;
                // Longitudes near 180 and -180 lie close together on the globe though far apart as
                // numbers: Tonga's -175.18524169921875 is about 5.44 degrees east of Fiji's
                // 179.37103271484375 across the 180th meridian (0.629 to reach 180, then 4.815
                // more).
                case "Tonga Standard Time":
                    aLoc.Longitude = -175.18524169921875;
                    aLoc.Latitude = -21.179289725795993;
                    break;
                case "Azores Standard Time":
                    aLoc.Longitude = -27.1966552734375;
                    aLoc.Latitude = 38.72623322072787;
                    break;
                case "Cape Verde Standard Time":
                    aLoc.Longitude = -24.224853515625;
                    aLoc.Latitude = 16.098598010301888;
                    break;
                case "Mid-Atlantic Standard Time":
                    aLoc.Longitude = -64.86328125;
                    aLoc.Latitude = 29.38217507514529;
                    break;
                case "SA Eastern Standard Time":
                    aLoc.Longitude = -52.58056640625;
                    aLoc.Latitude = 4.762572524280281;
                    break;
                case "E. South America Standard Time":
                    aLoc.Longitude = -47.9443359375;
                    aLoc.Latitude = -15.707662769583493;
                    break;
                case "Argentina Standard Time":
                    aLoc.Longitude = -58.7548828125;
                    aLoc.Latitude = -34.37971258046219;
                    break;
                // At 71.84938529518342 this is the northernmost latitude in the table.
                case "Greenland Standard Time":
                    aLoc.Longitude = -42.7587890625;
                    aLoc.Latitude = 71.84938529518342;
                    break;
                case "Montevideo Standard Time":
                    aLoc.Longitude = -56.1181640625;
                    aLoc.Latitude = -34.88593094075315;
                    break;
                case "Newfoundland Standard Time":
                    aLoc.Longitude = -74.43031311035156;
                    aLoc.Latitude = 41.043109614757654;
                    break;
                case "Paraguay Standard Time":
                    aLoc.Longitude = 125.75569152832031;
                    aLoc.Latitude = 7.597343575775395;
                    break;
                case "SA Western Standard Time":
                    aLoc.Longitude = 122.72964477539062;
                    aLoc.Latitude = 41.51783221717116;
                    break;
                case "Atlantic Standard Time":
                    aLoc.Longitude = -55.49400329589844;
                    aLoc.Latitude = 29.539411401181944;
                    break;
                case "Central Brazilian Standard Time":
                    aLoc.Longitude = -60.02655029296875;
                    aLoc.Latitude = -3.113776805328383;
                    break;
                case "Pacific SA Standard Time":
                    aLoc.Longitude = -117.169189453125;
                    aLoc.Latitude = 32.72028788113862;
                    break;
                case "Venezuela Standard Time":
                    aLoc.Longitude = -66.90399169921875;
                    aLoc.Latitude = 10.495913866004589;
                    break;
                case "US Eastern Standard Time":
                    aLoc.Longitude = -85.616455078125;
                    aLoc.Latitude = 40.55502620407214;
                    break;
                // Eastern Standard Time and US Eastern Standard Time are separate ids with
                // different pairs.
                case "Eastern Standard Time":
                    aLoc.Longitude = -78.22265625;
                    aLoc.Latitude = 45.583289756006316;
                    break;
                case "SA Pacific Standard Time":
                    aLoc.Longitude = -74.11376953125;
                    aLoc.Latitude = 4.631179340411012;
                    break;
                case "Central America Standard Time":
                    aLoc.Longitude = -84.90234375;
                    aLoc.Latitude = 12.039320557540572;
                    break;
                // Matching covers the whole string, so "Central Standard Time" and "Central
                // Standard Time (Mexico)" are distinct ids with different pairs.
                case "Central Standard Time":
                    aLoc.Longitude = -88.06640625;
                    aLoc.Latitude = 48.574789910928864;
                    break;
                // This id, "Mexic", "Mountain Standard Time (Mexico)" and "Mexico Standard Time 2"
                // all return (-99.07470703125, 19.394067895396613); "Mexic" matches only an Id
                // that is exactly those five letters.
                case "Central Standard Time (Mexico)":
                    aLoc.Longitude = -99.07470703125;
                    aLoc.Latitude = 19.394067895396613;
                    break;
                case "Mexic":
                    aLoc.Longitude = -99.07470703125;
                    aLoc.Latitude = 19.394067895396613;
                    break;
                case "Canada Central Standard Time":
                    aLoc.Longitude = -106.49871826171875;
                    aLoc.Latitude = 52.993297110978936;
                    break;
                // US Mountain and Mountain Standard Time share the pair (-111.11297607421875,
                // 34.0731374116421).
                case "US Mountain Standard Time":
                    aLoc.Longitude = -111.11297607421875;
                    aLoc.Latitude = 34.0731374116421;
                    break;
                case "Mountain Standard Time":
                    aLoc.Longitude = -111.11297607421875;
                    aLoc.Latitude = 34.0731374116421;
                    break;
                case "Mountain Standard Time (Mexico)":
                    aLoc.Longitude = -99.07470703125;
                    aLoc.Latitude = 19.394067895396613;
                    break;
                case "Mexico Standard Time 2":
                    aLoc.Longitude = -99.07470703125;
                    aLoc.Latitude = 19.394067895396613;
                    break;
                case "Pacific Standard Time":
                    aLoc.Longitude = -153.984375;
                    aLoc.Latitude = 50.736455137010665;
                    break;
                case "Pacific Standard Time (Mexico)":
                    aLoc.Longitude = -117.059326171875;
                    aLoc.Latitude = 32.55144352864431;
                    break;
                case "Alaskan Standard Time":
                    aLoc.Longitude = -154.4732666015625;
                    aLoc.Latitude = 63.68037740057974;
                    break;
                case "Hawaiian Standard Time":
                    aLoc.Longitude = -158.37890625;
                    aLoc.Latitude = 20.46818922264095;
                    break;
                case "Samoa Standard Time":
                    aLoc.Longitude = -177.5390625;
                    aLoc.Latitude = 28.28503329464068;
                    break;
                // Last case; an Id that matches none of the labels leaves the switch with aLoc
                // untouched.
                case "Dateline Standard Time":
                    aLoc.Longitude = 165.9375;
                    aLoc.Latitude = 27.371767300523047;
                    break;
            }
            // Returned whether or not a case matched; the shown code gives no separate sign of a
            // miss, so a caller that needs to tell must check the id itself.
            return aLoc;
        }
    }
}
