/*
 * Parses a multi-line reply into a list of geofence vertices, one per line. The constructor
 * chooses the text decoding from the connection type, runs Parser over the whole text and stores
 * the result as an array. DataToString and DataToStruct expose that array.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
    public class TU1EPA_ATResponseMsg_GF_Vertices : TU1EPA_ATResponseMsg
    {
        SU1EPA_Command_GF_Vertices[] BaseData;

        public TU1EPA_ATResponseMsg_GF_Vertices(TU1EPA_MsgInfo msginfo, byte[] data, ushort DataLength)
        {
            this.MsgInfo = msginfo;
            Fmsg = data;
            FDataLength = DataLength;
            CommandType = ECommandType.U1EPA_GF;
            string strConv = "";
            // TCP and UDP payloads are read as ASCII, and SMS and console payloads as UTF-16
            // little-endian. Any other connection type leaves the text empty.
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    strConv = System.Text.Encoding.ASCII.GetString(data);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    strConv = System.Text.Encoding.Unicode.GetString(data);
                    break;
            }
            BaseData = Parser(strConv).ToArray();
        }

        public override string DataToString()
        {
            string strResult = "";
            strResult += CommandType.ToString() + ",";

            for (int i = 0; i < BaseData.Length; i++)
            {
                if (strResult != "") strResult += " ";
                strResult += BaseData[i].DataToString();
            }
            return strResult;
        }

        public SU1EPA_Command_GF_Vertices[] DataToStruct()
        {
            return BaseData;
        }

        public static List<SU1EPA_Command_GF_Vertices> Parser(string ATCommand)
        {
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$'))
                TByteArray.CutString( ref ATCommand, 1);
            byte[] oldNew = { 0x0a };
            

            List<string> list = TByteArray.divideSring(ATCommand, TByteArray.ConvertToString(oldNew));
            List<SU1EPA_Command_GF_Vertices> result = new List<SU1EPA_Command_GF_Vertices>();


            for (int i = 0; i < list.Count; i++)
            {
                // Splitting on LF removes each line's LF. Appending it again turns a line that
                // ended in CR into one ending in CR LF, so GetCommandValue stops at the CR instead
                // of including it in the value.
                list[i] += TByteArray.ConvertToString(oldNew);
                 List<string>  values = TByteArray.divideSring(GetCommandValue(list[i]), ",");
                SU1EPA_Command_GF_Vertices gfV= new SU1EPA_Command_GF_Vertices();
                // Three values mean index, latitude and longitude, with the number set to 0; four
                // values add the number in second place. A line with any other count still adds a
                // default vertex, so the output has one entry for each split line.
                if (values.Count == 3)
                {
                    gfV.Index = Int32.Parse(values[0]);
                    gfV.Latitude = float.Parse(values[1]);
                    gfV.Longitude = float.Parse(values[2]);
                    gfV.No = 0;
                }
                else if (values.Count == 4)
                {
                    gfV.Index = Int32.Parse(values[0]);
                    gfV.No = Int32.Parse(values[1]);
                    gfV.Latitude = float.Parse(values[2]);
                    gfV.Longitude = float.Parse(values[3]);
                }
                result.Add(gfV);
            }
            return result;
        }
    }
}
