/*
 * Turns dotted text into an IPAddress, splitting it with TByteArray.divideSring on ".".
 */
using System;
using System.Net;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System.Collections.Generic;

namespace Cydatro.AVLS.GHost.Utility.Net
{
    public static class TNetTool
    {
        public static IPAddress StringToIPAddress(
            string Value
            )
        {
            List<String>
                Space = TByteArray.divideSring(Value, ".");
            // Each of four parts is read with byte.Parse, which throws for non-numeric text or
            // text outside 0 to 255; any other part count gives new IPAddress(0), the address
            // 0.0.0.0.
            if (Space.Count == 4)
            {
                return new IPAddress(new byte[4]{
                    byte.Parse(Space[0]),
                    byte.Parse(Space[1]),
                    byte.Parse(Space[2]),
                    byte.Parse(Space[3])});
            }
            else
                return new IPAddress(0);
        }
    }
}
