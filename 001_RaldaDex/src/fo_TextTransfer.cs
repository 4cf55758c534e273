/*
 * Converts text logs of device messages into encrypted SARTCData files. For each file chosen in
 * the dialog, Transfer parses every line as a U1EPA message and passes the first parsed message to
 * DataInput. DataInput expands GPS position reports into 30 one-second records through
 * GetSARTCData and appends to FPosList only the records newer than the last one kept. Save then
 * writes FPosList through FileTool.SaveBin next to the source file, and because FPosList is
 * cleared at the start of each file, each output holds only that file's records.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.IO;
using System.Windows.Forms;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA;

namespace RaldaDex
{
    public partial class fo_TextTransfer : Form
    {
        /// <summary>
        /// Lower bound for the mileages rebuilt in GetSARTCData; DataInput sets it to 0 before each
        /// message, and GetSARTCData sets it to the report's EPA_Mileage after filling a window.
        /// </summary>
        private int FLastMileage = 0;
        /// <summary>
        /// Records for the file being converted, kept by DataInput in strictly increasing RTCTime
        /// order.
        /// </summary>
        private List<SARTCData> FPosList = new List<SARTCData>();

        public fo_TextTransfer()
        {
            InitializeComponent();
        }

        private void bu_GetFile_Click(object sender, EventArgs e)
        {
            if (openFileDialog1.ShowDialog() == DialogResult.OK)
            {
                string s = "";
                foreach (string path in openFileDialog1.FileNames)
                {
                    s += path + "; ";
                }
                te_FilePath.Text = s;
            }
        }

        private void bu_Export_Click(object sender, EventArgs e)
        {
            // Works from the dialog's selected files, not from the text in te_FilePath, so typing
            // a path into the box has no effect; each file is converted and saved on its own.
            foreach (string path in openFileDialog1.FileNames)
            {
                Transfer(path);
            }
        }

        /// <summary>
        /// 轉檔
        /// </summary>
        /// <param name="path"></param>
        private void Transfer(string path)
        {
            StreamReader sw = File.OpenText(path);
            
            TU1EPA_MsgParse MsgParse = new TU1EPA_MsgParse();
            FPosList.Clear();

            while (!sw.EndOfStream)
            {
                string s = sw.ReadLine();

                // Each line is treated as one raw message received over TCP; a line the parser
                // throws on is skipped.
                byte[] buf = Encoding.ASCII.GetBytes(s);
                TBaseMsg[] Msgs = null;

                try
                {
                    Msgs = MsgParse.AnalysisMsg(buf, EMsgConnectionType.tcp);
                }
                catch
                {
                    continue;
                }

                // Only the first message parsed from a line is used.
                if (Msgs.Length>0)
                {
                    DataInput(Msgs[0]);
                }
            }
            //儲存
            Save(path);
        }

        /// <summary>
        /// 資料輸入
        /// </summary>
        /// <param name="msg"></param>
        private void DataInput(TBaseMsg msg)
        {
            FLastMileage = 0;
            TU1EPA_Header H = ((TU1EPA_MsgInfo)msg.MsgInfo).Header;
            TU1EPA_MsgType T = (TU1EPA_MsgType)H.GetMsgType();
            try
            {
                if (T.MsgType == EMsgType.U1EPA_PositionMsg)
                {


                    if (((TU1EPA_PositionMsg)msg).PosMsgType == EPositionMsg_MsgType.GPSMsg)
                    {

                        SU1EPA_PositionMsg PositionMsg = ((TU1EPA_PositionMsg_GPS)msg).DataToStruct();
                        SARTCData[] MITATODatas = GetSARTCData(PositionMsg);
                        foreach (SARTCData Data in MITATODatas)
                        {
                            // Messages that arrive less than 30 seconds apart give overlapping
                            // windows, and the strict RTCTime test keeps only the new seconds.
                            // Example: if the last kept record is 12:00:29 and the next window
                            // runs from 12:00:10 to 12:00:39, only 12:00:30 to 12:00:39 are added.
                            if (FPosList.Count == 0)
                            {
                                FPosList.Add(Data);
                            }
                            else if (FPosList[FPosList.Count - 1].RTCTime < Data.RTCTime)
                                FPosList.Add(Data);
                        }
                    }
                }
            }
            catch //最後的空白也會收進來
            {
            }
        }

        private void Save(string path)
        {           
            if (FPosList.Count <= 0) return;
            SARTCData[] MITATODatas = FPosList.ToArray();
            // Example: logs\trip.txt is saved as logs\trip.Bin in the same folder.
            string FilePath = Path.Combine(Path.GetDirectoryName(path), Path.GetFileNameWithoutExtension(path) + ".Bin");
            if (FileTool.SaveBin(MITATODatas,FilePath))
            {
                MessageBox.Show("存檔成功 " + FilePath);
            }
            else
            {
                MessageBox.Show("存檔失敗"); 
            }
        }
        
        /// <summary>
        /// 由的一般位置訊息轉出 30 組的 歷史位置出來
        /// </summary>
        /// <param name="PositionMsg"></param>
        /// <returns></returns>
        private SARTCData[] GetSARTCData(SU1EPA_PositionMsg PositionMsg)
        {
            if (PositionMsg.ExtendPosData.type == ExtendPosDataType.Statndard )
            { 
                 SU1EPA_ExtPositionMsg_Standard StandardData = ((TU1EPA_ExtendPosData_Statnard)PositionMsg.ExtendPosData).DataToStruct();
                 string sMITATO = StandardData.MITATOExtend;
                 // A standard extension shorter than 60 characters leaves all 30 entries at their
                 // default values.
                 SARTCData[] MITATODatas = new SARTCData[30];
                 if (sMITATO.Length >= 60)
                 { 
                    //前 30 秒的速度  30  *2 = 60
                     for (int i = 0; i<30;i++)
                     {
                         // Characters 2i and 2i+1 form one hex byte, the speed for second i; entry
                         // 29 carries the message's own time and entry 0 is 29 seconds earlier.
                         byte[] b = Cydatro.AVLS.GHost.Utility.ByteStr.TByteArray.ConverHexToBytes (sMITATO.Substring(i*2, 2));
                         MITATODatas[i].ModemID = PositionMsg.ModemID;
                         MITATODatas[i].Speed = b[0];
                         MITATODatas[i].RTCTime = PositionMsg.RTCTime.AddSeconds(-1*(29-i));
                     }
                    //在加上 最後一筆的靜止位置
                    int mil = StandardData.EPA_Mileage;
                    // Mileage is rebuilt backwards from the reported EPA_Mileage at entry 29: each
                    // earlier entry subtracts the next entry's speed times 0.2777777 (1/3.6),
                    // rounded by Convert.ToInt32. Example: mileage 10000 with speed 36 at entry 29
                    // gives 36 × 0.2777777 ≈ 10, so entry 28 gets 9990. A result below
                    // FLastMileage is replaced by FLastMileage, and the walk continues from that
                    // value.
                    for (int i = 29  ; i >=0;i--)
                    {
                        if (i == 29)
                        {
                            MITATODatas[i].Mileage = mil;
                            if (PositionMsg.MessageID != 2)  //20130208 行車服報告id也會是2，所以這邊要改判斷是否為2，需求定義出status Mark作為判斷。
                            {
                                MITATODatas[i].ReportID = PositionMsg.MessageID;
                            }
                            MITATODatas[i].Longitude = PositionMsg.Longitude ;
                            MITATODatas[i].Latitude = PositionMsg.Latitude ;
                            MITATODatas[i].Satellites = PositionMsg.Satellites;
                            MITATODatas[i].EPA_Voltage = StandardData.EPA_Voltage;
                        }
                        else
                        {
                            int tmpMileage = mil - Convert.ToInt32(MITATODatas[i + 1].Speed * 0.2777777);
                            if (tmpMileage >= FLastMileage)
                            {
                                MITATODatas[i].Mileage = tmpMileage;
                                mil = MITATODatas[i].Mileage;
                            }
                            else
                            {
                                MITATODatas[i].Mileage = FLastMileage;
                                mil = FLastMileage;
                            }
                        }
                    }

                    FLastMileage = StandardData.EPA_Mileage;
                 }
                 return MITATODatas;
            }
            else
                return new SARTCData[]{};
        }
    }


    public struct SARTCData
    {
        public UInt64 ModemID;
        public DateTime RTCTime;
        public UInt16 Speed;
        public Int32 Mileage;
        public Int32 ReportID;
        public float Longitude;
        public float Latitude;
        public byte Satellites;
        public float EPA_Voltage;

        /// <summary>
        /// Mileage scaled by 0.001, so 12345 gives 12.345.
        /// </summary>
        public double Mileage_Mile
        {
            get
            {
                return Mileage * 0.001;
            }
        }
        public double Voltage
        {
            get
            {
                // EPA_Voltage scaled by 0.001, so 12500 gives 12.5.
                return EPA_Voltage * 0.001;
            }
        }

    }
}
