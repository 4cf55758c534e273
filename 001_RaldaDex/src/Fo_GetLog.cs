/*
 * Runs a window that opens a serial connection to a device, asks it for one chosen day of logged
 * positions, and shows and saves what comes back. The open button must be used first: it creates
 * Device and FPort and enables the group box that holds the read and export buttons. A read sends
 * AT$GETPDS commands through Send and starts a timed wait. Replies arrive on the device's thread
 * in Device_ReceiveMsgHandler. Each position message is expanded into 30 per-second records,
 * filtered into PosList, and shown through Invoke. A GETPDS result or the timer ends the wait, and
 * export writes PosList to a bin file.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Text;
using System.Windows.Forms;

using System.IO.Ports;
using System.IO;

//DeviceComm
using Cydatro.AVLS.GHost.DeviceComm;
using Cydatro.AVLS.GHost.DeviceComm.U1EPA;

using Cydatro.AVLS.GHost.Connection;
using Cydatro.AVLS.GHost.CommBase;

using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA;


namespace RaldaDex
{
    public partial class Fo_GetLog : Form
    {
        // Device/////////////////////////////
        private TU1EPA_DeviceComm Device;
        
        /// <summary>
        /// Set from the port name when a port is opened; Send builds its target node from it, so it
        /// has to match the port Device was started on.
        /// </summary>
        public int FPort;

        /// <summary>
        /// A Windows Forms timer, so Tick runs on the UI thread; Iswaiting starts and stops it, and
        /// each position message restarts it.
        /// </summary>
        Timer WaitingTime = new Timer();

        /// <summary>
        /// Day of the last request that was sent successfully; zero Ticks means none was, and
        /// export then refuses to run.
        /// </summary>
        DateTime FPickDate = new DateTime();
        bool FIswaiting = false;
        

        /// <summary>
        /// Setting true locks the read and export buttons and the calendar, shows the waiting text
        /// and starts the timeout; false undoes all of it and clears the text. It touches controls,
        /// so it is only set on the UI thread, directly or through Invoke.
        /// </summary>
        private bool Iswaiting
        {
            get { return FIswaiting; }
            set {
                if (value) {
                    bu_getLog.Enabled = false;
                    bu_Export.Enabled = false;
                    monthCalendar1.Enabled = false;
                    FIswaiting = true;
                    la_state.Text = LanguageMgr.ResourceMgr.GetString("Waiting");

                    WaitingTime.Start();

                } else {
                    bu_getLog.Enabled = true;
                    bu_Export.Enabled = true;
                    monthCalendar1.Enabled = true;
                    FIswaiting = false;
                    la_state.Text = "";
                    WaitingTime.Stop();
                }
            }
        }        
        /// <summary>
        /// Records accepted for the chosen day, kept in strictly rising time order by AddNewPosData
        /// and read by export.
        /// </summary>
        private List<SARTCData> PosList = new List<SARTCData>();
        /// <summary>
        /// EPA mileage of the previous position message; it is the floor for back-filled mileages
        /// and is reset to 0 at each read.
        /// </summary>
        private int FLastMileage = 0;

        public Fo_GetLog()
        {
            InitializeComponent();
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            // Closing by the user only hides the form, so the same instance and its device
            // connection are kept for the next show. It closes for real when the main window closes.
            e.Cancel = e.CloseReason == CloseReason.UserClosing;
            this.Hide();
        }

        private void Fo_GetLog_Load(object sender, EventArgs e)
        {
            initUI();

            FindComPort();

            // 15000 ms: the wait times out after 15 seconds with no position message.
            WaitingTime.Interval = 15000;
            WaitingTime.Tick += new EventHandler(WattingTime_Tick);
            WaitingTime.Stop();
        }

        private void initUI() {
            Coh_NO.Text = LanguageMgr.ResourceMgr.GetString("RecordNumber");
            Coh_ModemID.Text = LanguageMgr.ResourceMgr.GetString("ModemID");
            Coh_Speed.Text = LanguageMgr.ResourceMgr.GetString("Speed");
            Coh_Odometer.Text = LanguageMgr.ResourceMgr.GetString("Odometer");
            Coh_RTCTime.Text = LanguageMgr.ResourceMgr.GetString("RTC_Time");
            Coh_ReportID.Text = LanguageMgr.ResourceMgr.GetString("ReportID");
            Coh_Latitude.Text = LanguageMgr.ResourceMgr.GetString("Latitude");
            Coh_Longitude.Text = LanguageMgr.ResourceMgr.GetString("Longitude");
            Coh_Satellites.Text = LanguageMgr.ResourceMgr.GetString("Satellites");
            Coh_Voltage.Text = LanguageMgr.ResourceMgr.GetString("Voltage");
        }

        /// <summary>
        /// Iswaiting = false clears la_state first, so the timeout text has to be set after it or
        /// it would be wiped.
        /// </summary>
        void WattingTime_Tick(object sender, EventArgs e) {
            Iswaiting = false;
            la_state.Text = LanguageMgr.ResourceMgr.GetString("TimeOut");
        }

        private void bu_open_Click(object sender, EventArgs e)
        {
            UIFirstLogTime("");
            
            // The button text comes from UISetObject's resource strings; these cases match only
            // the English and Chinese texts, so any other text matches no case.
            switch (bu_open.Text)
            {
                case "Open":
                case "開啟":
                    if (comb_device.SelectedItem == null)
                    {
                        UIFirstLogTime(LanguageMgr.ResourceMgr.GetString("COMPortError"));
                        break;
                    }
                    
                    // A previous connection is stopped before a new one replaces it.
                    if(Device != null)
                        Device.Stop();

                    
                    // The port number is the one the name ends with: "COM3" gives 3, and a device
                    // path that Mono lists, such as /dev/ttyUSB9, gives 9 and is opened by its name.
                    // A name without a number makes int.Parse throw.
                    string PortName = (string)comb_device.SelectedItem;
                    FPort = int.Parse(System.Text.RegularExpressions.Regex.Match(PortName, @"\d+$").Value);

                    Device = new TU1EPA_DeviceComm(EConnectionType.console);
                    // Console connection at 115200 baud, with the chosen name kept alongside the
                    // parsed number.
                    Device.HostSet(new THostSetting_Console(115200, FPort) { PortName = PortName });

                    Device.ReceiveMsgHandler += new TDeviceComm.ReceiveMsgEventHandler(Device_ReceiveMsgHandler);

                    bool Iscreate = Device.Start();

                    // On success SetObject enables the group box and turns the button into the
                    // close button; on failure both stay as they were and the port error is shown.
                    if (Iscreate)
                    {
                        SetObject(true);
                    }
                    else
                    {
                        UIFirstLogTime(LanguageMgr.ResourceMgr.GetString("COMPortError"));
                    }

                    break;
                case "Close":
                case "關閉":
                    
                    if (Device != null)
                    {
                        // The same GETPDS=0 command that bu_getLog_Click sends ahead of each
                        // request is sent before the port is stopped.
                        Send("AT$GETPDS=0");
                        Device.Stop();
                    }

                    SetObject(false);
                    // Ends any pending read so the buttons unlock and the timer stops.
                    Iswaiting = false;
                    break;
            }


        }

        /// <summary>
        /// False means the read finished and shows the done message; true shows nothing here. Both
        /// end the wait.
        /// </summary>
        private void ChangWaiting(bool state) {

            if(!state)
                MessageBox.Show("讀取完成");


            Iswaiting = false;
        }

        /// <summary>
        /// Only Standard extended data yields records; any other type gives an empty array. The
        /// first 60 hex characters hold 30 speed bytes, one per second, oldest first. With fewer
        /// than 60 characters, the 30 records keep their default values.
        /// </summary>
        private SARTCData[] GetSARTCData(SU1EPA_PositionMsg PositionMsg) {

            if (PositionMsg.ExtendPosData.type == ExtendPosDataType.Statndard)
            {
            
                SU1EPA_ExtPositionMsg_Standard ExtendData =    ((TU1EPA_ExtendPosData_Statnard)PositionMsg.ExtendPosData).DataToStruct();            
                string ARTCdata = ExtendData.MITATOExtend;

                SARTCData[] SARTCData_array = new SARTCData[30];

                if (ARTCdata.Length >= 60)
                { 

                    for (int i = 0; i < 30; i++) {

                        byte[] bbbbbb =  Cydatro.AVLS.GHost.Utility.ByteStr.TByteArray.ConverHexToBytes(ARTCdata.Substring(i * 2, 2));

                        SARTCData_array[i].ModemID = PositionMsg.ModemID;
                        SARTCData_array[i].Speed = bbbbbb[0];
                        
                        // Record 29 gets the message time and record 0 gets 29 seconds earlier;
                        // with an RTC time of 10:00:29, record 0 is at 10:00:00.
                        SARTCData_array[i].RTCTime = PositionMsg.RTCTime.AddSeconds((-1)*(29-i));

                    }

                    int CurrMileage = ExtendData.EPA_Mileage;

                    // Mileage is filled backwards from the message's EPA mileage. Each earlier
                    // record subtracts the later record's speed × 0.2777777 (1000/3600), rounded.
                    // For example, a mileage of 5000 and a speed of 36 at record 29 give 36 ×
                    // 0.2777777 ≈ 10, so record 28 gets 4990.
                    for (int i = 29; i >= 0; i--)
                    {
                        if (i == 29)
                        {
                            SARTCData_array[i].Mileage = CurrMileage;

                            // Message ID 2 leaves ReportID at 0, which shows as an empty cell.
                            // Only the last record carries position, satellites and voltage; the
                            // others keep zeros.
                            if (PositionMsg.MessageID != 2)
                            {
                                SARTCData_array[i].ReportID = PositionMsg.MessageID;
                            }
                            SARTCData_array[i].Longitude = PositionMsg.Longitude;
                            SARTCData_array[i].Latitude = PositionMsg.Latitude;
                            SARTCData_array[i].Satellites = PositionMsg.Satellites;
                            SARTCData_array[i].EPA_Voltage = ExtendData.EPA_Voltage;
                        }
                        else
                        {
                            int lastMileage = CurrMileage - (Convert.ToInt32(SARTCData_array[i + 1].Speed * 0.2777777));

                            // Values are never allowed below the previous message's mileage. Once
                            // a value is clamped, every earlier record in this message also gets
                            // FLastMileage, because subtracting a speed can only go lower.
                            if (lastMileage >= FLastMileage)
                            {
                                SARTCData_array[i].Mileage = lastMileage;

                                CurrMileage = SARTCData_array[i].Mileage;
                            }
                            else
                            {
                                SARTCData_array[i].Mileage = FLastMileage;
                                CurrMileage = FLastMileage;
                            }
                        }
                    }

                    // Stored as the floor for the next message.
                    FLastMileage = ExtendData.EPA_Mileage;
                }

                return SARTCData_array;
            }
            else
                return new SARTCData[0];
        }

        /// <summary>
        /// Runs on the device's thread. Each position line adds its 30 seconds to the list and
        /// restarts the wait's timeout. The device's GETPDS result ends the read: OK as done, and
        /// ERROR as a day without records (or a failed read once records have come).
        /// </summary>
        private void Device_ReceiveMsgHandler(TBaseMsg msg, TDeviceNode node)
        {
            if (msg is TU1EPA_PositionMsg_GPS)
            {
                // The timeout is restarted only while waiting, so a message that arrives after a
                // timeout does not start it again.
                this.Invoke(new MethodInvoker(delegate { if (Iswaiting) { WaitingTime.Stop(); WaitingTime.Start(); } }));
                AddNewPosData(GetSARTCData(((TU1EPA_PositionMsg_GPS)msg).DataToStruct()));
            }
            else if (msg is TU1EPA_ATResponseMsg_CommandResult && ((TU1EPA_ATResponseMsg_CommandResult)msg).ResultCommand == ECommandType.U1EPA_Getpds)
            {
                if (((TU1EPA_ATResponseMsg_CommandResult)msg).CommandResult == TU1EPA_ATResponseMsg_CommandResult.EResult.OK)
                {
                    this.Invoke(new DeChangeWaiting(ChangWaiting), false);
                }
                else
                {
                    this.Invoke(new DeChangeWaiting(ChangWaiting), true);
                    // Control.Invoke is synchronous, so ChangWaiting has already cleared the state
                    // text before this message is written; the opposite order would erase it. No
                    // records means no data for the day.
                    ChangeStateStr(LanguageMgr.ResourceMgr.GetString(PosList.Count == 0 ? "NoData" : "GetError"));
                }
            }
        }

        private void ChangeStateStr(string state)
        {
            this.Invoke(new DeChangeStateStr(ChangeStatestrUI), state);
        }

        private void ChangeStatestrUI(string state)
        {
            la_state.Text = state;
        }

        private void ChangeState(bool state)
        {
            this.Invoke(new DeChangeState(ChangeStateUI), state);
        }

        private void ChangeStateUI(bool state)
        {

        }

        private void FindComPort()
        {
            // DropDownList allows only the listed names, so no free text reaches the number parse
            // in bu_open_Click.
            comb_device.DataSource = SerialPort.GetPortNames();
            comb_device.DropDownStyle = ComboBoxStyle.DropDownList;
        }

        private void QueryFirstLogTime()
        {
            Send("AT$GPS1");            
        }

        /// <summary>
        /// Each call builds a console node for FPort and wraps the command as a free AT command. It
        /// returns SendMsg's result, or false if sending throws, as it does when Device is still
        /// null.
        /// </summary>
        public bool Send(string command)
        {
            TDeviceNode epaConsoleDevice = null;

            epaConsoleDevice = new TDeviceNode_Console(FPort, EDeviceType.U1EPA);

            TU1EPA_ATRequestMsg atMsg = null;                       
            atMsg = new TU1EPA_ATRequestMsg_FreeCommand(command);     

            if (atMsg != null) {
                
                try
                {
                    return Device.SendMsg(atMsg, epaConsoleDevice);
                }
                catch { 
                    return false; }
            }

            return true;
        }

        private void UpdateFirstLogTime(string str)
        {
            this.Invoke(new FirstLogtime(UIFirstLogTime), str);
        }

        private void UIFirstLogTime(string str)
        {
            le_FirstLogTime.Text = str;
        }

        /// <summary>
        /// Marshalled through Invoke so it can be called from any thread; on the UI thread, Invoke
        /// runs the delegate directly.
        /// </summary>
        private void SetObject(bool act)
        {
            this.Invoke(new DeSetObject(UISetObject), act);
        }

        private void UISetObject(bool act)
        {
            if (act)
            {
                groupBox1.Enabled = true;
                // These resource strings have to match the cases in bu_open_Click's switch.
                bu_open.Text = LanguageMgr.ResourceMgr.GetString("Status_Close");
            }
            else
            {
                groupBox1.Enabled = false;
                bu_open.Text = LanguageMgr.ResourceMgr.GetString("Status_Open");
            }
        }

        /// <summary>
        /// Sends GETPDS=0, blocks the UI for 2 seconds, then sends "AT$GETPDS=2000,YY,M,D,H,m". The
        /// year is reduced by 2000, the fields are not zero-padded, and all of them come from the
        /// calendar's SelectionStart.
        /// </summary>
        private void bu_getLog_Click(object sender, EventArgs e)
        {            
            int seconds = 2000;

            FLastMileage = 0;

            DateTime PickDate = monthCalendar1.SelectionStart;            

            Send("AT$GETPDS=0");
            System.Threading.Thread.Sleep(2000);

            string cmd = "AT$GETPDS=" +
                               seconds.ToString() + "," +
                               (PickDate.Year - 2000).ToString() + "," +
                               (PickDate.Month).ToString() + "," +
                               (PickDate.Day).ToString() + "," +
                               (PickDate.Hour).ToString() + "," +
                               (PickDate.Minute).ToString();

            // Only a successful send records the day, clears old records and starts the wait; a
            // failed one zeroes FPickDate so export stays refused.
            if (Send(cmd))
            {
                FPickDate = PickDate;

                ClearPosData();
                Iswaiting = true;
            }
            else {
                FPickDate = new DateTime();
            }
        }

        private void ClearPosData()
        {
            PosList.Clear();
            ClearList();

            la_Count.Text = LanguageMgr.ResourceMgr.GetString("DataCount") + ": 0";
        }

        private void ClearList()
        {
            this.Invoke(new DeClearUIPositionData(UIClearList));
        }

        private void UIClearList()
        {
            li_PosList.Items.Clear();
        }

        private void AddNewPosData(SARTCData[] SARTCData)
        {
            // Each record is compared only with the last accepted one, which keeps PosList
            // strictly rising. Duplicates from overlapping messages and earlier times are dropped,
            // and each accepted record is added to the list before it is shown.
            foreach (SARTCData Posdata in SARTCData) {

                ///超出選擇日期的資料捨棄 
                if (monthCalendar1.SelectionStart.Date.CompareTo(Posdata.RTCTime.Date) != 0)
                    continue;

                ///重複的時間及倒退的日期捨棄
                if (PosList.Count == 0 || (Posdata.RTCTime > PosList[PosList.Count - 1].RTCTime)) {                    

                    PosList.Add(Posdata);
                    
                    this.Invoke(new DePosData(UIAddNewPosData), Posdata);
                }                                
            }
        }

        private void UIAddNewPosData(SARTCData Posdata)
        {                                         

            // Ten columns, indices 0–9. Cells for zero values stay null and show empty.
            string[] strArray = new string[li_PosList.Columns.Count];

            // The row number is the current row count plus one.
            strArray[0] = (li_PosList.Items.Count + 1).ToString();
            strArray[1] = Posdata.ModemID.ToString();                        

            strArray[2] = Posdata.RTCTime.ToString("yyyy/MM/dd HH:mm:ss");
            strArray[3] = Posdata.Speed.ToString();
            // Mileage_Mile is shown with one decimal.
            strArray[4] = Posdata.Mileage_Mile.ToString("F1");

            if (Posdata.ReportID != 0)
                strArray[5] = ReportName(Posdata.ReportID);

            if (Posdata.Longitude != 0)
                strArray[6] = Posdata.Longitude.ToString();

            if (Posdata.Latitude != 0)
                strArray[7] = Posdata.Latitude.ToString();

            if (Posdata.Satellites != 0)
                strArray[8] = Posdata.Satellites.ToString();

            if (Posdata.EPA_Voltage != 0)
                strArray[9] = Posdata.EPA_Voltage.ToString();

            ListViewItem item = new ListViewItem(strArray);
            li_PosList.Items.Add(item);                  

            la_Count.Text = LanguageMgr.ResourceMgr.GetString("DataCount") + ": " + li_PosList.Items.Count.ToString();
        }

        private void bu_Export_Click(object sender, EventArgs e)
        {
            if (PosList.Count <= 0 || FPickDate.Ticks == 0)
                return;

            SARTCData[] SARTCData = PosList.ToArray();

            // The suggested name is "<ModemID of the first record>_<chosen day as yyyyMMdd>.Bin"
            // inside an Export folder under the startup path. The folder is created first so the
            // dialog can open there.
            saveFileDialog1.FileName = Application.StartupPath + "\\Export\\" + SARTCData[0].ModemID.ToString() + "_" + FPickDate.ToString("yyyyMMdd") + ".Bin";
            Directory.CreateDirectory(Application.StartupPath + "\\Export");

            if (saveFileDialog1.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {

                if (FileTool.SaveBin(SARTCData, saveFileDialog1.FileName))
                {
                    MessageBox.Show("存檔成功 " + saveFileDialog1.FileName);
                }
                else
                {
                    MessageBox.Show("存檔失敗");
                }
            }
            
        }
        /// <summary>
        /// Writes the list's headers and rows as comma-separated text in the system's default ANSI
        /// encoding. The column with DisplayIndex 0 and sub-item 0 are both skipped to drop the row
        /// number, and these stay aligned only while column order is unchanged.
        /// </summary>
        private void SaveCSV(string FilePath)
        {
            if (!Directory.Exists(Path.GetDirectoryName(FilePath)))
            {
                Directory.CreateDirectory(Path.GetDirectoryName(FilePath));
            }

            StreamWriter sw = new StreamWriter(FilePath, false, System.Text.Encoding.Default);

            string Linetext = "";

            foreach (ColumnHeader c in li_PosList.Columns)
            {
                if (c.DisplayIndex == 0)
                    continue;

                if (Linetext != "")
                    Linetext += ",";

                Linetext += c.Text;
            }

            sw.WriteLine(Linetext);

            foreach (ListViewItem item in li_PosList.Items)
            {
                Linetext = "";

                for (int i = 0; i < item.SubItems.Count; i++)
                {                    
                            
                    if (i == 0)
                        continue;

                    if (Linetext != "")
                        Linetext += ",";

                    Linetext += item.SubItems[i].Text;
                }

                sw.WriteLine(Linetext);
            }

            sw.Close();

        }

        /// <summary>
        /// Gives "id:name" when the table has the ID, for example "5:&lt;name&gt;", otherwise just
        /// the number.
        /// </summary>
        private string ReportName(int ReportID)
        {            

            if (TInitSetting.ReportIDTable.ContainsKey(ReportID))
            {
                string reportname = ReportID.ToString() + ":" + (string)TInitSetting.ReportIDTable[ReportID];

                return reportname;
            }
            else
            {
                return ReportID.ToString();
            }

            
        }

        /// <summary>
        /// Delegate signatures used to marshal the matching UI methods through Invoke.
        /// </summary>
        private delegate void DeChangeStateStr(string state);
        private delegate void DeChangeState(bool state);
        private delegate void DeSetObject(bool act);
        private delegate void FirstLogtime(string str);
        private delegate void DeClearUIPositionData();
        private delegate void DePosData(SARTCData Posdata);

        private delegate void DeChangeWaiting(bool state);
    }

    public static class TInitSetting
    {
        /// <summary>
        /// Maps integer report IDs 1–1000 to the names read from the INI file.
        /// </summary>
        public static Hashtable ReportIDTable = new Hashtable();

        /// <summary>
        /// Reads keys ReportID_1 to ReportID_1000 from the [Report] section, and "-1" marks a
        /// missing key. Calling it a second time makes Hashtable.Add throw on the first ID already
        /// present.
        /// </summary>
        public static void GetINI(string PathFile)
        {
            Cydatro.AVLS.GHost.Utility.ExtreSource.TiniFile ini = new Cydatro.AVLS.GHost.Utility.ExtreSource.TiniFile();

            for (int i = 1; i <= 1000; i++)
            {
                string ChIDKey = "ReportID_" + i.ToString();

                string ID = ini.GetINI("Report", ChIDKey, "-1", PathFile);

                if (ID != "-1")
                    ReportIDTable.Add(i, ID);
            }
        }
    }
}
