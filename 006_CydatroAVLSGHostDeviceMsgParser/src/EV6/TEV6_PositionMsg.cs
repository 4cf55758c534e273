/*
 * Parses one comma-separated EV6 position report into a position record and can produce its
 * acknowledgement. The constructor reads fields by fixed position: unit id, date, time, latitude
 * and longitude, then optional speed, direction, satellites, data type, three inputs and a user
 * value. Get_BinaryMsgAck builds the reply from the parsed unit id and GPS time, so it relies on
 * the constructor having filled them.
 */
using System;
using System.Collections.Generic;
using Cydatro.AVLS.GHost.Utility.GIS;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.EV6
{
    public class TEV6_PositionMsg : TBaseMsg
    {
        private SEV6_PositionMsg BaseData;

        public string UnitID
        {
            get { return BaseData.UnitID; }
        }

        public TEV6_PositionMsg(TEV6_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            List<string> datas = TByteArray.divideSring(TByteArray.ConvertToString(data), ",");
            // With fewer than 15 fields, parsing stops here: MsgInfo is set, but every record
            // field keeps its default.
            if (datas.Count < 15) return;
            // Field 0 is not read; the unit id is field 1.
            BaseData.UnitID = datas[1];
            string sTime = datas[2];
            // The date field is read as yyyyMMdd by taking 4 characters, then 2, then the rest.
            // The time field is split the same way as HHmmss, so "073015" gives 7:30:15.
            Int32 Year = Int32.Parse(TByteArray.CutString(ref sTime, 4));
            Int32 Month = Int32.Parse(TByteArray.CutString(ref sTime, 2));
            Int32 Day = Int32.Parse(sTime);
            sTime = datas[3];
            Int32 Hour = Int32.Parse(TByteArray.CutString(ref sTime, 2));
            Int32 Minute = Int32.Parse(TByteArray.CutString(ref sTime, 2));
            Int32 Second = Int32.Parse(sTime);
            BaseData.GPSTime = new DateTime(Year,Month,Day,Hour,Minute,Second);

            sTime = datas[4];
            // float.Parse uses the current culture, so the converted coordinate text must use that
            // culture's decimal separator.
            BaseData.Latitude = float.Parse(TUtility.ConvertCoordinate(sTime));


            sTime = datas[5];
            BaseData.Longitude = float.Parse(TUtility.ConvertCoordinate(sTime));

            // Fields 6 to 13 are optional; an empty field stores 0 instead of being parsed.
            if (datas[6] != "") BaseData.Speed = float.Parse(datas[6]);
            else BaseData.Speed = 0;

            if (datas[7] != "") BaseData.Direction = float.Parse(datas[7]);
            else BaseData.Direction = 0;

            if (datas[8] != "") BaseData.Satellites = byte.Parse(datas[8]);
            else BaseData.Satellites = 0;

            if (datas[9] != "") BaseData.DataType = byte.Parse(datas[9]);
            else BaseData.DataType = 0;

            if (datas[10] != "") BaseData.IOInput1 = byte.Parse(datas[10]);
            else BaseData.IOInput1 = 0;

            if (datas[11] != "") BaseData.IOInput2 = byte.Parse(datas[11]);
            else BaseData.IOInput2 = 0;

            if (datas[12] != "") BaseData.IOInput3 = byte.Parse(datas[12]);
            else BaseData.IOInput3 = 0;

            if (datas[13] != "") BaseData.UserDefine = uint.Parse(datas[13]);
            else BaseData.UserDefine = 0;

            if (datas.Count > 15)
                BaseData.CodeValue = datas[14];
        }

        public TEV6_BinaryAck Get_BinaryMsgAck()
        {
            TEV6_BinaryAck t = TEV6_BinaryAck.MakeBinaryAck(BaseData.UnitID, BaseData.GPSTime);
            return t;
        }

        public override String DataToString()
        {
            return TByteArray.ConvertToString(MsgInfo.msg);                     
        }

        public SEV6_PositionMsg DataToStruct() { return BaseData; }        
    }
}
