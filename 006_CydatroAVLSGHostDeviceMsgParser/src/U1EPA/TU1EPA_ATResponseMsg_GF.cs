/*
 * Parses a geofence reply into a one-element array of SU1EPA_Command_GF. The constructor decodes
 * the bytes as ASCII and stores the length it is given. Parser chooses the layout from how many
 * comma-separated values follow the '='.
 */
using System;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
    public class TU1EPA_ATResponseMsg_GF : TU1EPA_ATResponseMsg
    {
        SU1EPA_Command_GF[] BaseData;

        public TU1EPA_ATResponseMsg_GF(TU1EPA_MsgInfo msginfo, byte[] data, ushort DataLength)
        {
            this.MsgInfo = msginfo;
            Fmsg = data;
            FDataLength = DataLength;
            CommandType = ECommandType.U1EPA_GF;
            string strConv = "";
                    strConv = System.Text.Encoding.ASCII.GetString(data);

            BaseData = Parser(strConv);
        }

        /// <summary>
        /// The prefix makes strResult non-empty, so every element is preceded by a space, giving
        /// "U1EPA_GF, " followed by the element text.
        /// </summary>
        public override string DataToString()
        {
            string strResult = "";
            strResult += CommandType.ToString() + ",";

            for (int i = 0; i < BaseData.Length; i++)
            {
                if (strResult != "") strResult += " ";
                strResult += BaseData[i].DataToString(false);
            }
            return strResult;
        }

        public SU1EPA_Command_GF[] DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// The number of fields selects the layout. Three values give a single vertex numbered 1,
        /// and four give a vertex with its own number. Six describe a fence header whose last value
        /// sets the size of an array of empty vertex slots, so "1,0,2,30,100,4" yields four slots
        /// and zero radii. Seven give a header with entry and exit radii, no vertex count and one
        /// empty slot. Any other count leaves the struct at its defaults. Int32.Parse and
        /// float.Parse use the current culture and throw on text they cannot read.
        /// </summary>
        public static SU1EPA_Command_GF[] Parser(string ATCommand)
        {
            SU1EPA_Command_GF _sGF = new SU1EPA_Command_GF();
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$'))
                TByteArray.CutString(ref ATCommand, 1);
            string strValue = GetCommandValue(ATCommand);
            string[] strValues = strValue.Split(',');
            SU1EPA_Command_GF_Vertices gfV;
            switch (strValues.Length)
            {
                case 3:
                    gfV = new SU1EPA_Command_GF_Vertices();
                    gfV.Index = Int32.Parse(strValues[0]);
                    gfV.No = 1;
                    gfV.Latitude = float.Parse(strValues[1]);
                    gfV.Longitude = float.Parse(strValues[2]);
                    _sGF.GF_Vertices = new SU1EPA_Command_GF_Vertices[1] { gfV };
                    break;
                case 4:
                     gfV = new SU1EPA_Command_GF_Vertices();
                     gfV.Index = Int32.Parse(strValues[0]);
                     gfV.No = Int32.Parse(strValues[1]);
                     gfV.Latitude = float.Parse(strValues[2]);
                     gfV.Longitude = float.Parse(strValues[3]);
                     _sGF.GF_Vertices = new SU1EPA_Command_GF_Vertices[1] { gfV };
                    break;
                case 6:
                    _sGF.Index = Int32.Parse(strValues[0]);
                    _sGF.Prefix = Int32.Parse(strValues[1]);
                    _sGF.Type = Int32.Parse(strValues[2]);
                    _sGF.Delay = Int32.Parse(strValues[3]);
                    _sGF.MinMovement = Int32.Parse(strValues[4]);
                    _sGF.VerticeCount = Int32.Parse(strValues[5]);
                    _sGF.GF_Vertices = new SU1EPA_Command_GF_Vertices[_sGF.VerticeCount];
                    _sGF.Entry_Radius = 0;
                    _sGF.Exit_Radius = 0;
                    break;
                case 7:
                    _sGF.Index = Int32.Parse(strValues[0]);
                    _sGF.Prefix = Int32.Parse(strValues[1]);
                    _sGF.Type = Int32.Parse(strValues[2]);
                    _sGF.Delay = Int32.Parse(strValues[3]);
                    _sGF.MinMovement = Int32.Parse(strValues[4]);
                    _sGF.VerticeCount = 0;
                    _sGF.Entry_Radius = Int32.Parse(strValues[5]);
                    _sGF.Exit_Radius = Int32.Parse(strValues[6]);
                    _sGF.GF_Vertices = new SU1EPA_Command_GF_Vertices[1];
                    break;
            }
            // The result always holds exactly one element, whatever the layout.
            return new SU1EPA_Command_GF[1] { _sGF };
        }
    }
}
