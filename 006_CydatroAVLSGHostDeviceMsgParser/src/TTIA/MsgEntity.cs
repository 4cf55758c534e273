/*
 * Holds the payload of each TTIA packet type as public fields and moves it between raw bytes, a
 * copy of another message, and output as bytes or comma-separated text. The constructor that takes
 * a TTTIA_MsgInfo and a byte array parses the payload with Import(ref data) only when the
 * connection is tcp or udp. For any other connection type the fields keep their defaults.
 * Import(TTTIA_BaseMsg) copies fields from another instance of the same class and ignores every
 * other type. DataToBytes and DataToString start from the header held in MsgInfo and then emit the
 * fields in the order Import reads them, while DataLength counts only the payload bytes after the
 * header, so a field added to one method must be added to all of them in the same place.
 */
using System;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using Cydatro.AVLS.GHost.Utility;
using System.Net;
using System.IO;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.TTIA
{
    #region 車機發出之封包結構

    /// <summary>
    /// 行車日報收到後的回覆,封包結構為TTTIA_RegisterBack。
    /// </summary>
    /// 

    public class TTTIA_RegisterBack : TTTIA_BaseMsg
    {

        /// <summary>
        /// 0：失敗；1：成功
        /// </summary>
        public byte Result;

        /// <summary>
        /// 0：預排班（模糊排班）；1：指定路線
        /// </summary>
        public byte Schedule;

        /// <summary>
        /// 路線號碼(1-499)，0 時無指定路線
        /// </summary>
        public UInt16 RouteID;

        /// <summary>
        /// 路線方向(0:順向 1:逆向) 
        /// </summary>
        public byte RouteDirect;

        /// <summary>
        /// 路線分支 
        /// </summary>
        public byte RouteBranch;

        /// <summary>
        /// 路線資料版本 
        /// </summary>
        public byte[] RouteVer;

        /// <summary>
        /// 保留著以後修改 
        /// </summary>
        public byte[] Reserved;

        /// <summary>
        /// 駕駛員編號(0-999999999,0:表示無駕駛人)
        /// </summary>
        public uint DriverID;

        /// <summary>
        /// 駕駛ID名稱 
        /// </summary>
        public string DriverName;

        /// <summary>
        /// 發車時間 
        /// </summary>
        public byte DepartHr;

        /// <summary>
        /// 發車時間 
        /// </summary>
        public byte DepartMin;

        /// <summary>
        /// 通訊伺服器時間
        /// </summary>
        public byte Year;

        /// <summary>
        /// 通訊伺服器時間
        /// </summary>
        public byte Month;

        /// <summary>
        /// 通訊伺服器時間
        /// </summary>
        public byte Day;

        /// <summary>
        /// 通訊伺服器時間
        /// </summary>
        public byte Hour;

        /// <summary>
        /// 通訊伺服器時間
        /// </summary>
        public byte Min;

        /// <summary>
        /// 通訊伺服器時間
        /// </summary>
        public byte Sec;

        /// <summary>
        /// 事件旗標 
        /// </summary>
        public UInt16 Event;

        /// <summary>
        /// RPM設定值
        /// </summary>
        public UInt16 RPM;

        /// <summary>
        /// 加速設定值(0~9)
        /// </summary>
        public byte Accelerate;

        /// <summary>
        /// 減速設定值(0~9)
        /// </summary>
        public byte Decelerate;

        /// <summary>
        /// 怠速時間(0-32767,0:不偵測)
        /// </summary>
        public byte Halt;

        /// <summary>
        /// 進入街道範圍(0-255 m)
        /// </summary>
        public byte InRadius;

        /// <summary>
        /// 離開街道範圍(0-255 m)
        /// </summary>
        public byte OutRadius;

        /// <summary>
        /// 有效移動距離(0-1023,0:不偵測)
        /// </summary>
        public UInt16 Movement;

        /// <summary>
        /// 重要資料更新時間(0: 停止)
        /// </summary>
        public byte OTATime;

        /// <summary>
        /// OTA載入位置(IP位址)
        /// </summary>
        public string OTAIP;

        /// <summary>
        /// OTA載入位置(通訊埠)
        /// </summary>
        public UInt16 OTAPort;

        /// <summary>
        /// 封包的資料長度
        /// </summary>
        public int DataLength
        {
            get
            {
                // Always 48 from GetDataLength; the value does not depend on what the fields hold,
                // such as the text in DriverName.
                return GetDataLength();
            }
        }
        /// <summary>
        /// 車機設定要求
        /// </summary>
        public TTTIA_RegisterBack()
        {
            // Both arrays start as two zero bytes so DataToBytes has 2-byte arrays to write even
            // when nothing was imported; BinaryWriter cannot write a null array.
            RouteVer = new byte[2];
            Reserved = new byte[2];
        }
        /// <summary>
        /// 車機設定要求
        /// </summary>
        /// <param name="msginfo"></param>
        public TTTIA_RegisterBack(TTTIA_MsgInfo msginfo)
        {
            RouteVer = new byte[2];
            Reserved = new byte[2];
            // Only the message info is stored; every other field stays at its default until Import
            // runs or the caller sets it.
            FMsgInfo = msginfo;
        }
        /// <summary>
        /// 車機設定要求
        /// </summary>
        /// <param name="msginfo"></param>
        /// <param name="data"></param>
        public TTTIA_RegisterBack(TTTIA_MsgInfo msginfo, byte[] data)
        {
            RouteVer = new byte[2];
            Reserved = new byte[2];

            FMsgInfo = msginfo;

            // The payload is parsed only for tcp and udp; for any other connection type data is
            // ignored, and RouteVer and Reserved stay as two zero bytes.
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    Import(ref data);
                    break;
            }
        }
        /// <summary>
        /// 填入資料
        /// </summary>
        /// <param name="msg"></param>
        public override void Import(TTTIA_BaseMsg msg)
        {
            // A message of any other type leaves this object unchanged.
            if (msg is TTTIA_RegisterBack)
            {

                TTTIA_RegisterBack rbm = (TTTIA_RegisterBack)msg;

                Result = rbm.Result;
                Schedule = rbm.Schedule;
                RouteID = rbm.RouteID;
                RouteDirect = rbm.RouteDirect;
                RouteBranch = rbm.RouteBranch;
                // RouteVer takes the source's array object itself, not a copy, so later changes to
                // its bytes through either object show in both; Reserved is not copied.
                RouteVer = rbm.RouteVer;
                DriverID = rbm.DriverID;
                DriverName = rbm.DriverName;
                DepartHr = rbm.DepartHr;
                DepartMin = rbm.DepartMin;
                Year = rbm.Year;
                Month = rbm.Month;
                Day = rbm.Day;
                Hour = rbm.Hour;
                Min = rbm.Min;
                Sec = rbm.Sec;
                Event = rbm.Event;
                RPM = rbm.RPM;
                Accelerate = rbm.Accelerate;
                Decelerate = rbm.Decelerate;
                Halt = rbm.Halt;
                InRadius = rbm.InRadius;
                OutRadius = rbm.OutRadius;
                Movement = rbm.Movement;
                OTATime = rbm.OTATime;
                OTAIP = rbm.OTAIP;
                OTAPort = rbm.OTAPort;
            }
        }
        /// <summary>
        /// 匯入byte[]並轉為資料
        /// </summary>
        /// <param name="data"></param>
        public override void Import(ref byte[] data)
        {
            // Fields are read in wire order, with data passed by ref to every call and every cut
            // starting at offset 0, so each TByteArray call is relied on to leave data just past
            // the bytes it took; moving any line shifts every later field.
            this.Result = TByteArray.ByteConvert(ref data);
            this.Schedule = TByteArray.ByteConvert(ref data);
            this.RouteID = TByteArray.UInt16Convert(ref data);
            this.RouteDirect = TByteArray.ByteConvert(ref data);
            this.RouteBranch = TByteArray.ByteConvert(ref data);
            // Two bytes each for the route data version and the reserved slot, the same sizes the
            // constructors give these arrays.
            this.RouteVer = TByteArray.CutBytes(ref data, 0, 2);
            this.Reserved = TByteArray.CutBytes(ref data, 0, 2);
            this.DriverID = TByteArray.UInt32Convert(ref data);
            // The driver name is a fixed 8-byte slot, passed through ASCIIFilter in
            // RemoveCtrlChars mode before ASCII decoding; DataToBytes writes this slot padded with
            // NUL characters to 8.
            this.DriverName = Encoding.ASCII.GetString(TByteArray.ASCIIFilter(
                                                       TByteArray.CutBytes(ref data, 0, 8),
                                                       TByteArray.EFilterMode.RemoveCtrlChars));

            this.DepartHr = TByteArray.ByteConvert(ref data);

            this.DepartMin = TByteArray.ByteConvert(ref data);
            this.Year = TByteArray.ByteConvert(ref data);
            this.Month = TByteArray.ByteConvert(ref data);
            this.Day = TByteArray.ByteConvert(ref data);
            this.Hour = TByteArray.ByteConvert(ref data);
            this.Min = TByteArray.ByteConvert(ref data);
            this.Sec = TByteArray.ByteConvert(ref data);
            this.Event = TByteArray.UInt16Convert(ref data);
            this.RPM = TByteArray.UInt16Convert(ref data);
            this.Accelerate = TByteArray.ByteConvert(ref data);
            this.Decelerate = TByteArray.ByteConvert(ref data);
            this.Halt = TByteArray.ByteConvert(ref data);
            this.InRadius = TByteArray.ByteConvert(ref data);
            this.OutRadius = TByteArray.ByteConvert(ref data);
            this.Movement = TByteArray.UInt16Convert(ref data);
            this.OTATime = TByteArray.ByteConvert(ref data);
            this.OTAIP = new IPAddress(TByteArray.CutBytes(ref data, 0, 4)).ToString();
            this.OTAPort = TByteArray.UInt16Convert(ref data);
        }
        /// <summary>
        /// 輸出字串
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            // Builds one comma-separated line: header text, then the fields in import order,
            // without Reserved; DriverName and OTAIP must be set, since ToString is called on
            // them.
            string str = "";

            // The cast requires MsgInfo to be a TTTIA_MsgInfo; its header text is always the first
            // column.
            str += ((TTTIA_MsgInfo)MsgInfo).Header.DataToString() + ",";

            str += Result.ToString() + ",";
            str += Schedule.ToString() + ",";
            str += RouteID.ToString() + ",";
            str += RouteDirect.ToString() + ",";
            str += RouteBranch.ToString() + ",";
            // RouteVer is shown as filtered ASCII text, not as two numbers.
            str += Encoding.ASCII.GetString(TByteArray.ASCIIFilter(RouteVer,
                                                                   TByteArray.EFilterMode.RemoveCtrlChars)) + ",";
            str += DriverID.ToString() + ",";
            str += DriverName.ToString() + ",";
            str += DepartHr.ToString() + ",";
            str += DepartMin.ToString() + ",";
            str += Year.ToString() + ",";
            str += Month.ToString() + ",";
            str += Day.ToString() + ",";
            str += Hour.ToString() + ",";
            str += Min.ToString() + ",";
            str += Sec.ToString() + ",";
            str += Event.ToString() + ",";
            str += RPM.ToString() + ",";
            str += Accelerate.ToString() + ",";
            str += Decelerate.ToString() + ",";
            str += Halt.ToString() + ",";
            str += InRadius.ToString() + ",";
            str += OutRadius.ToString() + ",";
            str += Movement.ToString() + ",";
            str += OTATime.ToString() + ",";
            str += OTAIP.ToString() + ",";
            str += OTAPort.ToString();

            return str;
        }
        /// <summary>
        /// 重轉為byte[]
        /// </summary>
        /// <returns></returns>
        public override byte[] DataToBytes()
        {
            // Writes the header bytes and then every payload field, Reserved included, in the
            // order Import reads them; BinaryWriter stores UInt16 and uint values little-endian.
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);

            // The header comes first, so the result is a whole packet, longer than the payload
            // counted by DataLength.
            bw.Write(((TTTIA_MsgInfo)MsgInfo).Header.DataToBytes());
            bw.Write(Result);
            bw.Write(Schedule);
            bw.Write(RouteID);
            bw.Write(RouteDirect);
            bw.Write(RouteBranch);
            bw.Write(RouteVer);
            bw.Write(Reserved);
            bw.Write(DriverID);
            // DriverName is forced to exactly 8 characters: setting Length pads with '\0' or cuts
            // the tail, so "AB" becomes "AB" plus six NULs and a 10-character name loses its last
            // two; ASCII encoding then gives 8 bytes, with any non-ASCII character written as '?'.
            StringBuilder sb = new StringBuilder(DriverName, 8);
            sb.Length = 8;
            byte[] trans_data = System.Text.Encoding.ASCII.GetBytes(sb.ToString());
            bw.Write(trans_data);
            bw.Write(DepartHr);
            bw.Write(DepartMin);
            bw.Write(Year);
            bw.Write(Month);
            bw.Write(Day);
            bw.Write(Hour);
            bw.Write(Min);
            bw.Write(Sec);
            bw.Write(Event);
            bw.Write(RPM);
            bw.Write(Accelerate);
            bw.Write(Decelerate);
            bw.Write(Halt);
            bw.Write(InRadius);
            bw.Write(OutRadius);
            bw.Write(Movement);
            bw.Write(OTATime);
            bw.Write(IPAddress.Parse(OTAIP).GetAddressBytes());
            bw.Write(OTAPort);

            return ms.ToArray();
        }
        /// <summary>
        /// 取得資料區的長度
        /// </summary>
        /// <returns></returns>
        protected int GetDataLength()
        {
            // 48 is the sum of the fixed field sizes: 1+1+2+1+1+2+2+4+8+1+1, then 6 for the date
            // and time bytes, then 2+2+1+1+1+1+1+2+1+4+2; the header is not counted.
            int length = 48;



            return length;
        }
    }
    /// <summary>
    /// Payload that selects a route: a 2-byte route number followed by a direction byte and a
    /// branch byte, 4 bytes in all.
    /// </summary>
    public class TTTIA_ModifyPath : TTTIA_BaseMsg
    {
        /// <summary>
        /// 路線號碼(1-499)，0 時無指定路線
        /// </summary>
        public UInt16 RouteID;

        /// <summary>
        /// 路線方向(0:順向 1:逆向) 
        /// </summary>
        public byte RouteDirect;

        /// <summary>
        /// 路線分支 
        /// </summary>
        public byte RouteBranch;

        /// <summary>
        /// 封包的資料長度
        /// </summary>
        public int DataLength
        {
            get
            {
                return GetDataLength();
            }
        }
        public TTTIA_ModifyPath()
        {
        }
        public TTTIA_ModifyPath(TTTIA_MsgInfo msginfo, byte[] data)
        {
            FMsgInfo = msginfo;
            // As in TTTIA_RegisterBack, data is parsed only for tcp and udp connections; otherwise
            // the three fields stay zero.
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    Import(ref data);
                    break;
            }
        }

        public override void Import(TTTIA_BaseMsg msg)
        {
            // Messages of any other type are ignored.
            if (msg is TTTIA_ModifyPath)
            {
                TTTIA_ModifyPath mpm = (TTTIA_ModifyPath)msg;

                this.RouteID = mpm.RouteID;
                this.RouteDirect = mpm.RouteDirect;
                this.RouteBranch = mpm.RouteBranch;
            }
        }
        public override void Import(ref byte[] data)
        {
            // Route number, then direction, then branch, the same order DataToBytes writes them.
            RouteID = TByteArray.UInt16Convert(ref data);
            RouteDirect = TByteArray.ByteConvert(ref data);
            RouteBranch = TByteArray.ByteConvert(ref data);
        }

        public override string DataToString()
        {
            string str = "";

            // The cast requires MsgInfo to be a TTTIA_MsgInfo; the three fields follow the header
            // text with no trailing comma.
            str += ((TTTIA_MsgInfo)MsgInfo).Header.DataToString() + ",";
            str += RouteID.ToString() + ",";
            str += RouteDirect.ToString() + ",";
            str += RouteBranch.ToString();

            return str;
        }
        public override byte[] DataToBytes()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);

            // Header bytes first, then the 4 payload bytes.
            bw.Write(((TTTIA_MsgInfo)MsgInfo).Header.DataToBytes());
            bw.Write(RouteID);
            bw.Write(RouteDirect);
            bw.Write(RouteBranch);

            return ms.ToArray();
        }

        /// <summary>
        /// 取得資料區的長度
        /// </summary>
        /// <returns></returns>
        protected int GetDataLength()
        {
            // 2 bytes for RouteID plus 1 each for RouteDirect and RouteBranch.
            int length = 4;



            return length;
        }
    }

    /// <summary>
    /// Batch of buffered monitoring records: a count byte and a reserved byte, then that many
    /// STTIA_MonitorStructType1 entries, each of which parses, prints, writes and measures itself.
    /// </summary>
    public class TTTIA_RegularReport : TTTIA_BaseMsg
    {
        /// <summary>
        /// 監控位置緩衝資料筆數(n)
        /// </summary>
        public byte MonitorDataCount;

        /// <summary>
        /// 保留 
        /// </summary>
        public byte Reserved;

        /// <summary>
        /// 監控位置緩衝資料
        /// 1.暫存在本體上的定時定距資料
        /// 2.為車機斷訊期間所累積的監控資料
        /// </summary>
        public STTIA_MonitorStructType1[] MonitorDatas;

        /// <summary>
        /// 封包的資料長度
        /// </summary>
        public int DataLength
        {
            get
            {
                return GetDataLength();
            }
        }
        public TTTIA_RegularReport()
        {
            // An empty array rather than null lets DataToString, DataToBytes and GetDataLength
            // loop over zero entries.
            MonitorDatas = new STTIA_MonitorStructType1[0];

        }
        public TTTIA_RegularReport(TTTIA_MsgInfo msginfo, byte[] data)
        {
            FMsgInfo = msginfo;
            // Unlike the parameterless constructor, this one leaves MonitorDatas unassigned when
            // the connection is neither tcp nor udp.
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    Import(ref data);
                    break;
            }
        }

        public override void Import(TTTIA_BaseMsg msg)
        {
            if (msg is TTTIA_RegularReport)
            {
                TTTIA_RegularReport rebm = (TTTIA_RegularReport)msg;

                this.MonitorDataCount = rebm.MonitorDataCount;
                // Clone gives this object its own array, so putting a different entry into the
                // source's array later does not change this one; Reserved is not copied.
                this.MonitorDatas = (STTIA_MonitorStructType1[])rebm.MonitorDatas.Clone();
            }
        }
        public override void Import(ref byte[] data)
        {
            this.MonitorDataCount = TByteArray.ByteConvert(ref data);
            this.Reserved = TByteArray.ByteConvert(ref data);

            // The array size comes from the count byte, so 0 to 255 entries; a count of 3 reads
            // three records back to back from the bytes after the reserved byte.
            MonitorDatas = new STTIA_MonitorStructType1[(int)MonitorDataCount];

            // Every entry reads from the same data, passed by ref, in array order, so entry i
            // starts where entry i-1 ended.
            for (int i = 0; i < MonitorDatas.Length; i++)
                MonitorDatas[i].Import(ref data);
        }

        public override string DataToString()
        {
            string str = "";

            str += ((TTTIA_MsgInfo)MsgInfo).Header.DataToString() + ",";
            str += MonitorDataCount.ToString() + ",";

            // Commas go only between entries; with a count of 0 the line ends with the comma after
            // the count, as in "header,0,".
            for (int i = 0; i < MonitorDatas.Length; i++)
            {
                str += MonitorDatas[i].DataToString();
                if (i != MonitorDatas.Length - 1)
                    str += ",";
            }
            return str;
        }
        public override byte[] DataToBytes()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);

            bw.Write(((TTTIA_MsgInfo)MsgInfo).Header.DataToBytes());
            bw.Write(MonitorDataCount);
            bw.Write(Reserved);

            // The count written above is the MonitorDataCount field, not MonitorDatas.Length, so
            // the two must agree or Import will read a different number of records back.
            foreach (STTIA_MonitorStructType1 mds in MonitorDatas)
                bw.Write(mds.DataToBytes());

            return ms.ToArray();
        }

        protected int GetDataLength()
        {
            // 2 bytes for the count and reserved byte, plus each entry's own DataLength; the
            // header is not counted.
            int length = 2;

            foreach (STTIA_MonitorStructType1 mds1 in MonitorDatas)
                length += mds1.DataLength;

            return length;

        }
    }
    /// <summary>
    /// Text notice: an action byte, a 2-byte ID and a reserved byte, followed by Big5-encoded text
    /// that runs to the end of the payload.
    /// </summary>
    public class TTTIA_Notefication : TTTIA_BaseMsg
    {
        /// <summary>
        /// 動作(1:下傳 2:取消 3:刪除) 
        /// </summary>
        public byte Action;

        /// <summary>
        /// 事件編號(1-65535) 
        /// </summary>
        public UInt16 InfoID;

        /// <summary>
        /// 保留 
        /// </summary>
        public byte Reserved;

        /// <summary>
        /// Text body, Big5 on the wire; no length field precedes it, so it takes every byte left
        /// after the fixed 4-byte part.
        /// </summary>
        public string Information;

        /// <summary>
        /// 封包的資料長度
        /// </summary>
        public int DataLength
        {
            get
            {
                return GetDataLength();
            }
        }
        public TTTIA_Notefication()
        {
        }
        /// <summary>
        /// 簡訊下傳給車機 
        /// </summary>
        /// <param name="msginfo">簡訊訊息格式</param>
        public TTTIA_Notefication(TTTIA_MsgInfo msginfo)
        {
            // Only the message info is stored; the other fields stay at their defaults until the
            // caller sets them.
            FMsgInfo = msginfo;
        }


        public TTTIA_Notefication(TTTIA_MsgInfo msginfo, byte[] data)
        {
            FMsgInfo = msginfo;
            // As in the other messages, data is parsed only for tcp and udp connections.
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    Import(ref data);
                    break; ;
            }
        }

        public override void Import(TTTIA_BaseMsg msg)
        {
            if (msg is TTTIA_Notefication)
            {
                TTTIA_Notefication mpm = (TTTIA_Notefication)msg;

                // Reserved is not copied.
                this.Action = mpm.Action;
                this.InfoID = mpm.InfoID;
                this.Information = mpm.Information;
            }
        }
        public override void Import(ref byte[] data)
        {
            this.Action = TByteArray.ByteConvert(ref data);
            this.InfoID = TByteArray.UInt16Convert(ref data);
            this.Reserved = TByteArray.ByteConvert(ref data);

            // Whatever remains in data after the 4 fixed bytes is decoded as Big5, which relies on
            // the three reads above having taken their bytes off data.
            this.Information = Encoding.GetEncoding("big5").GetString(data);
        }

        public override string DataToString()
        {
            string str = "";

            str += ((TTTIA_MsgInfo)MsgInfo).Header.DataToString() + ",";
            str += this.Action.ToString() + ",";
            str += this.InfoID.ToString() + ",";
            // Information goes last with no separator after it; commas inside the text are not
            // escaped, so splitting the line on commas can give extra columns.
            str += this.Information;
            return str;
        }
        public override byte[] DataToBytes()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);

            bw.Write(((TTTIA_MsgInfo)MsgInfo).Header.DataToBytes());
            bw.Write(Action);
            bw.Write(InfoID);
            bw.Write(Reserved);
            // No length goes before the text, matching Import, which takes all remaining bytes;
            // Information must not be null here.
            bw.Write(Encoding.GetEncoding("big5").GetBytes(this.Information));
            return ms.ToArray();
        }


        protected int GetDataLength()
        {
            // 4 fixed bytes plus the Big5 byte count of Information, not its character count; two
            // Chinese characters take 4 bytes in Big5, giving 8.
            int length = 4 + (Encoding.GetEncoding("big5").GetBytes(this.Information)).Length;

            return length;
        }
    }
    /// <summary>
    /// Last report before shutdown: one STTIA_MonitorStructType2 record, then a 2-byte reconnect
    /// time and two 1-byte rate values.
    /// </summary>
    public class TTTIA_Shutdown : TTTIA_BaseMsg
    {
        /// <summary>
        /// 目前暫存在本體上的定時定距資料 
        /// </summary>
        public STTIA_MonitorStructType2 MonitorData;

        /// <summary>
        /// MCU_PSD重新連線時間(0-65535) 
        /// </summary>
        public UInt16 PSDReconnect;

        /// <summary>
        /// 封包速度(0-65535) 
        /// </summary>
        public byte PacketRatio;

        /// <summary>
        /// GPS速度 
        /// </summary>
        public byte GPSRatio;

        /// <summary>
        /// 封包的資料長度
        /// </summary>
        public int DataLength
        {
            get
            {
                return GetDataLength();
            }
        }
        public TTTIA_Shutdown()
        {
        }

        public TTTIA_Shutdown(TTTIA_MsgInfo msginfo, byte[] data)
        {
            FMsgInfo = msginfo;
            // As in the other messages, data is parsed only for tcp and udp connections.
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    Import(ref data);
                    break;
            }
        }

        public override void Import(TTTIA_BaseMsg msg)
        {
            if (msg is TTTIA_Shutdown)
            {
                TTTIA_Shutdown mpm = (TTTIA_Shutdown)msg;

                this.MonitorData = mpm.MonitorData;
                this.PSDReconnect = mpm.PSDReconnect;
                this.PacketRatio = mpm.PacketRatio;
                this.GPSRatio = mpm.GPSRatio;
            }
        }
        public override void Import(ref byte[] data)
        {
            // The monitor record is read first from the same data, passed by ref, and must leave
            // data at the reconnect field; DataToBytes writes in the same order.
            this.MonitorData.Import(ref data);
            this.PSDReconnect = TByteArray.UInt16Convert(ref data);
            this.PacketRatio = TByteArray.ByteConvert(ref data);
            this.GPSRatio = TByteArray.ByteConvert(ref data);
        }

        public override string DataToString()
        {
            string str = "";

            str += ((TTTIA_MsgInfo)MsgInfo).Header.DataToString() + ",";
            // The record's own text goes between the header and the three numbers, so the column
            // count depends on what that record prints.
            str += this.MonitorData.DataToString() + ",";
            str += this.PSDReconnect.ToString() + ",";
            str += this.PacketRatio.ToString() + ",";
            str += this.GPSRatio.ToString();

            return str;
        }
        public override byte[] DataToBytes()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);

            bw.Write(((TTTIA_MsgInfo)MsgInfo).Header.DataToBytes());
            bw.Write(MonitorData.DataToBytes());
            bw.Write(PSDReconnect);
            bw.Write(PacketRatio);
            bw.Write(GPSRatio);

            return ms.ToArray();
        }

        /// <summary>
        /// 取得資料區的長度
        /// </summary>
        /// <returns></returns>
        protected int GetDataLength()
        {
            int length = 0;

            // 4 is 2 bytes of PSDReconnect plus 1 each for PacketRatio and GPSRatio; the record's
            // own DataLength is added to it.
            length += 4;
            length += this.MonitorData.DataLength;

            return length;
        }
    }

    /// <summary>
    /// Two-byte payload: a module byte, then a code byte.
    /// </summary>
    public class TTTIA_ErrorReport : TTTIA_BaseMsg
    {
        /// <summary>
        /// 模組(1:SD 2:OVD 3:系統)
        /// </summary>
        public byte Module;

        /// <summary>
        /// 錯誤編號(0:卡上最近一次紀錄 1:卡上曆史紀錄)
        /// </summary>
        public byte Code;

        /// <summary>
        /// 封包的資料長度
        /// </summary>
        public int DataLength
        {
            get
            {
                return GetDataLength();
            }
        }
        public TTTIA_ErrorReport()
        {
        }

        public TTTIA_ErrorReport(TTTIA_MsgInfo msginfo, byte[] data)
        {
            FMsgInfo = msginfo;
            // As in the other messages, data is parsed only for tcp and udp connections.
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    Import(ref data);
                    break;
            }
        }

        public override void Import(TTTIA_BaseMsg msg)
        {
            if (msg is TTTIA_ErrorReport)
            {
                TTTIA_ErrorReport mpm = (TTTIA_ErrorReport)msg;

                this.Module = mpm.Module;
                this.Code = mpm.Code;
            }
        }
        public override void Import(ref byte[] data)
        {
            this.Module = TByteArray.ByteConvert(ref data);
            this.Code = TByteArray.ByteConvert(ref data);
        }

        public override string DataToString()
        {
            string str = "";

            str += ((TTTIA_MsgInfo)MsgInfo).Header.DataToString() + ",";
            str += this.Module.ToString() + ",";
            str += this.Code.ToString();

            return str;
        }
        public override byte[] DataToBytes()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);

            bw.Write(((TTTIA_MsgInfo)MsgInfo).Header.DataToBytes());
            bw.Write(Module);
            bw.Write(Code);

            return ms.ToArray();
        }

        /// <summary>
        /// 取得資料區的長度
        /// </summary>
        /// <returns></returns>
        protected int GetDataLength()
        {
            // Module and Code, one byte each; the header is not counted.
            int length = 2;
            return length;
        }
    }

    /// <summary>
    /// Event payload: a 2-byte event type and a 2-byte route number, then a direction byte and a
    /// branch byte, 6 bytes in all.
    /// </summary>
    public class TTTIA_Event : TTTIA_BaseMsg
    {
        /// <summary>
        /// 事件類型
        /// </summary>
        public UInt16 EventType;

        /// <summary>
        /// 發生事件的路線號碼(1-499)，0：無指定路線) 
        /// </summary>
        public UInt16 RouteID;

        /// <summary>
        /// 路線方向(0:順向 1:逆向) 
        /// </summary>
        public byte RouteDirect;

        /// <summary>
        /// 路線分支 
        /// </summary>
        public byte RouteBranch;

        /// <summary>
        /// 封包的資料長度
        /// </summary>
        public int DataLength
        {
            get
            {
                return GetDataLength();
            }
        }
        public TTTIA_Event()
        {
        }

        public TTTIA_Event(TTTIA_MsgInfo msginfo, byte[] data)
        {
            FMsgInfo = msginfo;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    Import(ref data);
                    break;
            }
        }

        public override void Import(TTTIA_BaseMsg msg)
        {
            if (msg is TTTIA_Event)
            {
                TTTIA_Event mpm = (TTTIA_Event)msg;

                this.EventType = mpm.EventType;
                this.RouteID = mpm.RouteID;
                this.RouteDirect = mpm.RouteDirect;
                this.RouteBranch = mpm.RouteBranch;
            }
        }
        public override void Import(ref byte[] data)
        {
            // Type, route, direction, branch: the order DataToBytes writes them.
            this.EventType = TByteArray.UInt16Convert(ref data);
            this.RouteID = TByteArray.UInt16Convert(ref data);
            this.RouteDirect = TByteArray.ByteConvert(ref data);
            this.RouteBranch = TByteArray.ByteConvert(ref data);
        }

        public override string DataToString()
        {
            string str = "";

            str += ((TTTIA_MsgInfo)MsgInfo).Header.DataToString() + ",";
            str += EventType.ToString() + ",";
            str += RouteID.ToString() + ",";
            str += RouteDirect.ToString() + ",";
            str += RouteBranch.ToString();

            return str;
        }
        public override byte[] DataToBytes()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);

            bw.Write(((TTTIA_MsgInfo)MsgInfo).Header.DataToBytes());
            bw.Write(EventType);
            bw.Write(RouteID);
            bw.Write(RouteDirect);
            bw.Write(RouteBranch);

            return ms.ToArray();
        }

        /// <summary>
        /// 取得資料區的長度
        /// </summary>
        /// <returns></returns>
        protected int GetDataLength()
        {
            // 2 + 2 + 1 + 1 bytes; the header is not counted.
            int length = 6;
            return length;
        }
    }
    #endregion
}
