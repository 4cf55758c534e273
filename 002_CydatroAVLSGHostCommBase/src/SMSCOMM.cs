/*
 * Drives a GSM modem over a serial port with AT commands: it opens the port, runs a list of setup
 * commands one per OK reply, checks the network and signal strength, sends SMS messages one at a
 * time from a queue, and decodes incoming messages. Bytes from the port are joined into lines in
 * Port_ReceivedData, and each line goes to OnDataAnalysis, which compares it with m_SendMsg, the
 * last thing sent, to choose the next step. Three timers drive the rest: a one-second reply
 * watchdog that restarts setup, a 30-second operator and signal check, and a 20-second send
 * watchdog that drops the message in flight. Outgoing text becomes SMS PDU hex (7-bit septets or
 * UCS2) or plain text, depending on CommunicationMode, and incoming PDUs are parsed back into text
 * and a sender number. Callers learn results only through CommStatusEvent, MessageSendEvent and
 * ReceiveDateEvent.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO.Ports;
using System.Threading;
using System.Timers;

namespace Cydatro.AVLS.GHost.CommBase
{
    /// <summary>
    /// Set the port number, baud rate, handshake, service center and communication mode before
    /// OpenPort, which reads them when it configures the port and builds the setup commands.
    /// </summary>
    public class SMSCOMM
    {
        /// <summary>
        /// Debug mode
        /// </summary>
        private const bool DebugMode = false;
        /// <summary>
        /// Max message length
        /// </summary>
        private const int MAX_MESSAGE_LENGTH = 500;
        /// <summary>
        /// The max length of SMS message
        /// </summary>
        private const int MAX_SMS_LENGTH = 320;
        /// <summary>
        /// Modem timeout interval
        /// </summary>
        private const int MODEM_TIMEOUT = 1000;
        /// <summary>
        /// The time of checking GSM signal
        /// </summary>
        private const int CHECK_GSM_TIME = 30000;
        /// <summary>
        /// Timeout of sending message
        /// </summary>
        private const int SEND_TIMEOUT = 20000;
        /// <summary>
        /// Modem timeout errorcode;
        /// </summary>
        private const int MODEM_TIMEOUT_ERROECODE = 610;
        /// <summary>
        /// No GSM signal errorcode;
        /// </summary>
        private const int NO_SIGNAL = 620;
        /// <summary>
        /// low GSM signal errorcode
        /// </summary>
        private const int LOW_SIGNAL = 630;
        /// <summary>
        /// Send SMS message timeout errorcode;
        /// </summary>
        private const int TIMEOUT_ERRORCODE = 600;
        /// <summary>
        /// Comm port 
        /// </summary>
        private SerialPort port = new SerialPort();
        /// <summary>
        /// Baudrate of port
        /// </summary>
        public int m_baudRate; 
        /// <summary>
        /// Comm port number
        /// </summary>
        public short m_comPort;
        /// <summary>
        /// Handshake mode
        /// </summary>
        private Handshake FHandshake;
        /// <summary>
        /// Modem timeout timer
        /// </summary>
        System.Timers.Timer tCheckModemTimeOut = new System.Timers.Timer(MODEM_TIMEOUT);
        /// <summary>
        /// Check GSM signal timer
        /// </summary>
        System.Timers.Timer tChecKGSMSignal = new System.Timers.Timer(CHECK_GSM_TIME);
        /// <summary>
        /// Timer of sending message
        /// </summary>
        System.Timers.Timer tCheckSend = new System.Timers.Timer(SEND_TIMEOUT);
        /// <summary>
        /// Init mode command list vector
        /// </summary>
        private List<string> m_InitModeCommandList = new List<string>();
        /// <summary>
        /// Message list will be sent vector
        /// </summary>
        private List<OUTMESSAGE> m_MessageList = new List<OUTMESSAGE>();
        /// <summary>
        /// SMS message Service Center
        /// </summary>
        public string m_SMSServiceCenter;
        /// <summary>
        /// Message will be sent
        /// </summary>
        private string m_SendMsg = "";
        /// <summary>
        /// Feedback message from modem
        /// </summary>
        private string m_RespondMsg = "";
        /// <summary>
        /// Receiving message
        /// </summary>
        private char[] IncomingMsg = new char[MAX_MESSAGE_LENGTH];
        /// <summary>
        /// Messaging encode format
        /// </summary>
        public int m_CommunicationMode;
        /// <summary>
        /// Messaging encode format
        /// </summary>
        private byte m_CurrentDCS = 0;
        /// <summary>
        /// Length of reciving message
        /// </summary>
        private int m_MessageLength = 0;
        /// <summary>
        /// output command
        /// </summary>
        private char[] OutputCommand = new char[MAX_MESSAGE_LENGTH];
        /// <summary>
        /// Sending message ID
        /// </summary>
        private short m_MsgID = 0;
        /// <summary>
        /// length of sending message
        /// </summary>
        private int m_CommandLength = 0;
        /// <summary>
        /// Message count on SIM card
        /// </summary>
        private int m_iSIMCount;
        /// <summary>
        /// ID of sending message
        /// </summary>
        private short m_SendID = 0;
        /// <summary>
        /// Receiving phone number
        /// </summary>
        private string InComePhone = "";
        /// <summary>
        /// Set by ProcessIncomingPDU from the sender's address type; when false, the decoded caller
        /// number gets a leading '+'.
        /// </summary>
        private bool m_bLocalNum = false;
        /// <summary>
        /// Incoming message decoded successfully
        /// </summary>
        private bool bStart = false;
        /// <summary>
        /// Only wires handlers: the timers start disabled and the port stays closed until OpenPort.
        /// </summary>
        public SMSCOMM()
        {
            tCheckModemTimeOut.Elapsed += new System.Timers.ElapsedEventHandler(CheckModemTimeOut);
            tChecKGSMSignal.Elapsed += new System.Timers.ElapsedEventHandler(CheckGSMTime);
            tCheckSend.Elapsed += new System.Timers.ElapsedEventHandler(CheckSend);
            port.DataReceived += new SerialDataReceivedEventHandler(Port_ReceivedData);
        }

        public int baudRateProp
        {
            get
            {
                return m_baudRate;
            }
            set
            {
                m_baudRate = value;
            }
        }
        public short comPortProp
        {
            get
            {
                return m_comPort;
            }
            set
            {
                m_comPort = value;
            }
        }
        public Handshake HandshakeMode
        {
            get
            {
                return this.FHandshake;
            }
            set
            {
                this.FHandshake = value;
            }
        }
        /// <summary>
        /// Null or empty leaves AT+CSCA out of setup, so the modem's own service center setting is
        /// not changed.
        /// </summary>
        public string SMSServiceCenterProp
        {
            get
            {
                return m_SMSServiceCenter;
            }
            set
            {
                m_SMSServiceCenter = value;
            }
        }
        /// <summary>
        /// 0 selects PDU mode and 1 text mode: the value is sent in AT+CMGF, and the send, prompt
        /// and receive code all branch on it.
        /// </summary>
        public int CommunicationMode
        {
            get
            {
                return m_CommunicationMode;
            }
            set
            {
                m_CommunicationMode = value;
            }
        }
        /// <summary>
        /// Copies each char of str as one byte into c from index 0; Convert.ToByte throws for a
        /// char above 255, and c must be longer than str so the caller can put a terminator after
        /// it.
        /// </summary>
        private void sprintf(byte[] c, string str)
        {
            for (int i = 0; i < str.Length; i++)
                c[i] = Convert.ToByte(str[i]);
        }
        /// <summary>
        /// Counts chars up to the first '\0', or the whole array when there is none, like the C
        /// function; new arrays are zero-filled, so this gives the used length of the fixed buffers
        /// in this class.
        /// </summary>
        public int strlen(char[] c)
        {
            int i = 0, sign;
            sign = c.GetUpperBound(0); ;
            while ((i <= sign) && (c[i]!=0))
                i++;
           return i;
        }
        /// <summary>
        /// Byte version; PortWrite uses it to decide how much of its 500-byte buffer to send, so a
        /// payload must not contain a zero byte.
        /// </summary>
        public int strlen(byte[] c)
        {
            int i = 0, sign;
            sign = c.GetUpperBound(0); ;
            while ((i <= sign) && (c[i]!=0))
                i++;
            return i;           
        }
        private struct Div_t
        {
            public int quot;
            public int rem;
        }
        /// <summary>
        /// Integer division giving quotient and remainder; for the non-negative x used here, rem
        /// equals x % y. Example: Div(13, 7) gives quot 1 and rem 6.
        /// </summary>
        private Div_t Div(int x, int y)
        {
            Div_t v = new Div_t();
            v.quot = x / y;
            v.rem = x-v.quot*y;
            return v;
        }
        /// <summary>
        /// Copies n chars from c2 at m into c1 at k, cutting the count so neither array is overrun.
        /// Unlike C it writes no terminator and does not stop at '\0', so callers rely on c1 being
        /// zero past the copy. Example: n 6, c2 length 4 and m 0 give a count of 4.
        /// </summary>
        private void strncpy(char[] c1, int k, char[] c2, int m, int n)
        {
            int count = n;
            if (m + n > c2.Length)
                count = c2.Length - m;
            if (k + count > c1.Length)
                count = c1.Length - k;
            for (int i = 0; i < count; i++)
            {
                c1[i + k] = c2[i + m];
            }
        }
        #region CheckModemTimeOut
        /// <summary>
        /// Runs when a second passes after a command with no reply line, since OnDataAnalysis
        /// closes this timer on every line. It reports 610, rebuilds the setup list the way
        /// OpenPort does and sends its first command again, so setup starts over.
        /// </summary>
        private void CheckModemTimeOut(Object source, System.Timers.ElapsedEventArgs e)
        {
            tCheckModemTimeOut.Close();
            Int32 errorcode = MODEM_TIMEOUT_ERROECODE;
            CommStatusEvent(errorcode);
            if (m_InitModeCommandList.Count != 0)
                m_InitModeCommandList.Clear();
            m_InitModeCommandList.Add("ate0");
            m_InitModeCommandList.Add("AT+CMEE=1");
            // "AT+CSCA=" is only a placeholder; when OnDataAnalysis reaches it in the list, it
            // sends it with the service center number in quotes.
            if (!string.IsNullOrEmpty(m_SMSServiceCenter))
                m_InitModeCommandList.Add("AT+CSCA=");
            string ss=string.Format("AT+CMGF={0}", m_CommunicationMode);
            m_InitModeCommandList.Add(ss);
            m_InitModeCommandList.Add("AT+CPMS=\"SM\"");
            // Setup runs one command at a time: only the head is sent here, and each OK in
            // OnDataAnalysis removes it and sends the next.
            m_SendMsg = m_InitModeCommandList[0];
            SendCommandMsg(m_SendMsg);
            tCheckModemTimeOut.Start();
        }
        #endregion

        #region CheckGSMTime
        /// <summary>
        /// Fires every 30 seconds once started, and OpenPort also calls it right after the first
        /// setup command. OnDataAnalysis answers a registered operator with AT+CSQ and turns the
        /// signal level into a status event. It replaces m_SendMsg, which changes how the next OK
        /// is read.
        /// </summary>
        private void CheckGSMTime(Object source, System.Timers.ElapsedEventArgs e)
        {
            m_SendMsg = "AT+COPS?";
            SendCommandMsg(m_SendMsg);
            tCheckModemTimeOut.Start();
        }
        #endregion
        #region CheckSend
        /// <summary>
        /// Runs 20 seconds after a message body is written if no OK or +CMS ERROR has closed the
        /// timer. The head of the queue is dropped, the next message is started with its AT+CMGS
        /// line, and the dropped message's ID is reported with 600.
        /// </summary>
        private void CheckSend(Object source, System.Timers.ElapsedEventArgs e)
        {
            short errorcode;
            tCheckSend.Close();
            m_MessageList.RemoveAt(0);
            if (m_MessageList.Count != 0)
            {
                OUTMESSAGE outmessage = (OUTMESSAGE)m_MessageList[0];
                m_SendMsg = "AT+CMGS=" + outmessage.m_CommandLength;
                SendCommandMsg(m_SendMsg);
            }
            errorcode = TIMEOUT_ERRORCODE;
            MessageSendEvent(m_SendID, errorcode);            
        }
        #region SendCommandMsg
        /// <summary>
        /// Writes either a command or a message body, chosen by m_RespondMsg, the last line
        /// received. Unless that line starts with '&gt;', msg is an AT command and gets a carriage
        /// return (13). After the '&gt;' prompt, msg is the body, encoded with
        /// Encoding.GetEncoding(0), the default code page, and in text mode followed by 26
        /// (Ctrl-Z). In PDU mode the body from ConvertSMSPDUformat already ends with 0x1A.
        /// </summary>
        private void SendCommandMsg(string msg)
        {
            tChecKGSMSignal.Close();
            tChecKGSMSignal.Start();

            // msg must stay shorter than 500 bytes to leave room for the final byte, and the write
            // stops at the first zero byte, because PortWrite sends strlen(bBuff) bytes.
            byte[] bBuff = new byte[MAX_MESSAGE_LENGTH]; 
            if (m_RespondMsg.IndexOf(">") != 0)
            {
                sprintf(bBuff, msg);
                bBuff[msg.Length] = Convert.ToByte(13);
            }
            else
            {
                byte[] b_tmp = new byte[msg.Length * 2];
                b_tmp = System.Text.Encoding.GetEncoding(0).GetBytes(msg);
                for (int i = 0; i < b_tmp.GetLength(0); i++)
                {
                    bBuff[i] = b_tmp[i];
                }
                if (m_CommunicationMode==1)
                    bBuff[b_tmp.GetLength(0)] = 26;
            }
            try
            {
                if (port.IsOpen)
                {
                    // The write runs on its own thread and the caller waits at most MODEM_TIMEOUT
                    // (one second) for it; exceptions here and in PortWrite are swallowed.
                    Thread portWriteThread = new Thread(new ParameterizedThreadStart(PortWrite));
                    portWriteThread.Start(bBuff);
                    portWriteThread.Join(MODEM_TIMEOUT);
                }
            }
            catch (Exception)
            { }
        }
        #region PortWrite
        /// <summary>
        /// Thread body for SendCommandMsg: Arg is the zero-terminated byte buffer, the bytes before
        /// the first zero are written, and exceptions from the port are discarded.
        /// </summary>
        private void PortWrite(Object Arg)
        {
            byte[] bBuff = (byte[])Arg;
            try
            {
                port.Write(bBuff, 0, strlen(bBuff));
            }
            catch { }
        }
        #endregion
        #endregion
        #region ClosePort
        /// <summary>
        /// Stops the three timers and closes the port; on Mono the polling thread ends by itself,
        /// because its loop checks port.IsOpen.
        /// </summary>
        public void ClosePort()
        {
            tCheckModemTimeOut.Close();
            tChecKGSMSignal.Close();
            tCheckSend.Close();
            port.Close();
        }
        #endregion
        #region OpenPort
        /// <summary>
        /// Returns false when opening the port or a step after it throws. On success, setup goes on
        /// asynchronously, and readiness is reported later as 0 through CommStatusEvent, once the
        /// modem accepts AT+CNMI.
        /// </summary>
        public Boolean OpenPort()
        {
            if (port.IsOpen)
                port.Close();

            string portName;
            // Port numbers from 10 up use the Win32 device path form; lower ones use the plain
            // name. Example: 3 gives COM3 and 12 gives \\.\COM12.
            if(comPortProp<10)
                portName = string.Format("COM{0}", comPortProp);
            else
                portName = string.Format("\\\\.\\COM{0}", comPortProp);
            port.PortName=portName;
            port.BaudRate=m_baudRate;
            port.Parity = Parity.None;
            port.DataBits = 8;
            port.StopBits = StopBits.One;
            port.DtrEnable = true;
            port.Handshake = FHandshake;
            try
            {
                port.Open();
                // Mono never raises DataReceived: a thread polls BytesToRead and calls the same handler.
                if (Type.GetType("Mono.Runtime") != null)
                {
                    MonoPoll = new Thread(PollPort);
                    MonoPoll.IsBackground = true;
                    MonoPoll.Start();
                }
                // A single Ctrl-Z (26) goes out first. It ends any message body a modem may still
                // be taking at a '>' prompt, and strlen gives 1 because the byte is nonzero.
                byte[] tmp = new byte[1];
                tmp[0] = 26;
                port.Write(tmp, 0, strlen(tmp));
                // The list is not cleared here, unlike in CheckModemTimeOut, so another OpenPort
                // call adds a second set after any commands still queued.
                m_InitModeCommandList.Add("ate0");
                m_InitModeCommandList.Add("AT+CMEE=1");
                if (!string.IsNullOrEmpty(m_SMSServiceCenter))
                    m_InitModeCommandList.Add("AT+CSCA=");
                string ss = string.Format("AT+CMGF={0}", m_CommunicationMode);
                m_InitModeCommandList.Add(ss);
                m_InitModeCommandList.Add("AT+CPMS=\"SM\"");
                m_SendMsg = m_InitModeCommandList[0];
                // The reply watchdog starts before the write, so a modem that never answers still
                // leads to CheckModemTimeOut.
                tCheckModemTimeOut.Start();

                SendCommandMsg(m_SendMsg);
                // The operator check is sent at once, not after 30 seconds, and m_SendMsg becomes
                // AT+COPS?; OnDataAnalysis explains what the next OK then does.
                CheckGSMTime(null, null);
                return true;
            }
            catch
            {
                return false;
            }
        }
        #endregion

        #endregion
        #region MessageHanding
        /// <summary>
        /// Reads the first two chars of source as a hex pair, high digit first; digits and
        /// uppercase A–F are expected. Example: {'1','A'} gives 1*16 + 10 = 26.
        /// </summary>
        private byte ahextoi(char[] source)
        {
            byte d, t;
            if ((source[0] >= '0') && (source[0] <= '9'))
                t =Convert.ToByte(source[0] - '0');
            else
                t = Convert.ToByte(source[0] - 'A' + 10);
            d = Convert.ToByte(((t * 16) & 0xFF));
            byte t1;
            if ((source[1] >= '0') && (source[1] <= '9'))
                t1 = Convert.ToByte(source[1] - '0');
            else
                t1 = Convert.ToByte(source[1] - 'A' + 10);
            d = Convert.ToByte((d + t1) & 0xFF);
            return d;
        }
        #region SwapPhoneNumber
        /// <summary>
        /// Undoes the nibble swap of a PDU address in place: each pair of chars is exchanged, then
        /// a trailing 'F' filler is cut off. Example: "2143F5" becomes "12345F" and then "12345".
        /// </summary>
        private void SwapPhoneNumber(char[] number)
        {
            char temp='\0';
            Div_t v;
            byte i = 0;
            while ((i <= number.GetUpperBound(0))&&(number[i]!=0))
            {
                v = Div(i, 2);
                if (v.rem == 0)
                    temp = number[i];
                else
                {
                    number[i - 1] = number[i];
                    number[i] = temp;
                }
                i++;
            }
            if (number[i-1] == 'F')
                number[i-1] = '\0';
            else
                number[i] = '\0';
        }
        #endregion
        #region TransStringToHex
        /// <summary>
        /// Turns the hex text in source, from index i to the first '\0', into dest with one char
        /// per octet, and returns the number of whole octets. Example: "4F4B" gives 'O','K' and
        /// returns 2. A trailing odd digit is left as a high nibble, then overwritten by the
        /// terminator.
        /// </summary>
        private byte TransStringToHex(char[] dest, char[] source,int i)
        {
            bool high = true;
            byte temp;
            byte _is7bit = 0;
            int index = 0;            
            while ((i <= source.GetUpperBound(0))&&(source[i]!=0))
            {
                if ((source[i] >= '0') && (source[i] <= '9'))
                    temp = Convert.ToByte(source[i] - '0');
                else
                    temp = Convert.ToByte(source[i] - 'A' + 10);
                if (high)
                {
                    dest[index] = Convert.ToChar((temp * 16) & 0xff);
                    high = false;
                    i++;
                }
                else
                {
                    temp=Convert.ToByte(temp & 0x0f);
                    dest[index] = Convert.ToChar(dest[index] | temp);
                    high = true;
                    i++;
                    index++;
                    _is7bit = Convert.ToByte(_is7bit + 1);
                }
            }
            dest[index] = '\0';
            return _is7bit;
        }
        #endregion

        #region TransNormalChar
        /// <summary>
        /// Maps the two GSM 7-bit default alphabet codes handled here to ASCII, 0 to '@' (64) and 2
        /// to '$' (36), and passes every other value through; TransSpecialChar does the reverse
        /// when packing.
        /// </summary>
        private char TransNormalChar(char charx)
        {
            if (charx == 0)
                return Convert.ToChar(64);
            else if (charx == 2)
                return Convert.ToChar(36);
            else
                return charx;
        }
        #endregion

        #region SeptetsToStr
        /// <summary>
        /// Unpacks GSM 7-bit data, in which 7 octets hold 8 septets. length counts octets, not
        /// chars, and the output can be 8/7 as long.
        /// </summary>
        private void SeptetsToStr(char[] dest, char[] str, byte length)
        {
            int i = 0;
            byte _tmp;
            var v = new Div_t();
            var flag = false;
            byte k = 0;
            byte x;
            var k1 = 0;
            var i1 = 0;
            x = 0;
            for (; x < length; x++)
            {
                // For octet x with r = x mod 7, the low 7-r bits are shifted left r and joined
                // with the r bits carried in k from the previous octet. The octet's top r+1 bits
                // become the new carry.
                v = Div(i, 7);
                switch (Convert.ToByte(v.rem))
                {
                    // Example: octets E8 34 give 0xE8 & 0x7F = 0x68 'h' with carry 1, then (0x34 &
                    // 0x3F) << 1 | 1 = 0x69 'i'.
                    case 0:
                        dest[k1] = TransNormalChar(Convert.ToChar((str[i1] & 0x7f)));
                        _tmp = Convert.ToByte(str[i1]);
                        k = Convert.ToByte(_tmp >> 7);
                        k1++;
                        break;
                    case 1:
                        dest[k1] = Convert.ToChar((str[i1] & 0x3F));
                        dest[k1] = Convert.ToChar((dest[k1] << 1) & 0xff);
                        dest[k1] = TransNormalChar(Convert.ToChar((dest[k1] | k)));
                        _tmp = Convert.ToByte(str[i1]);
                        k = Convert.ToByte(_tmp >> 6);
                        k1++;
                        break;
                    case 2:
                        dest[k1] = Convert.ToChar((str[i1] & 0x1F));
                        dest[k1] = Convert.ToChar((dest[k1] << 2) & 0xff);
                        dest[k1] = TransNormalChar(Convert.ToChar((dest[k1] | k)));
                        _tmp = Convert.ToByte(str[i1]);
                        k = Convert.ToByte(_tmp >> 5);
                        k1++;
                        break;
                    case 3:
                        dest[k1] = Convert.ToChar((str[i1] & 0x0F));
                        dest[k1] = Convert.ToChar((dest[k1] << 3) & 0xff);
                        dest[k1] = TransNormalChar(Convert.ToChar((dest[k1] | k)));
                        _tmp = Convert.ToByte(str[i1]);
                        k = Convert.ToByte(_tmp >> 4);
                        k1++;
                        break;
                    case 4:
                        dest[k1] = Convert.ToChar((str[i1] & 0x07));
                        dest[k1] = Convert.ToChar((dest[k1] << 4) & 0xff);
                        dest[k1] = TransNormalChar(Convert.ToChar((dest[k1] | k)));
                        _tmp = Convert.ToByte(str[i1]);
                        k = Convert.ToByte(_tmp >> 3);
                        k1++;
                        break;
                    case 5:
                        dest[k1] = Convert.ToChar((str[i1] & 0x03));
                        dest[k1] = Convert.ToChar((dest[k1] << 5) & 0xff);
                        dest[k1] = TransNormalChar(Convert.ToChar((dest[k1] | k)));
                        _tmp = Convert.ToByte(str[i1]);
                        k = Convert.ToByte(_tmp >> 2);
                        k1++;
                        break;
                    case 6:
                        dest[k1] = Convert.ToChar((str[i1] & 0x01));
                        dest[k1] = Convert.ToChar((dest[k1] << 6) & 0xff);
                        dest[k1] = TransNormalChar(Convert.ToChar((dest[k1] | k)));
                        _tmp = Convert.ToByte(str[i1]);
                        k = Convert.ToByte(_tmp >> 1);
                        k1++;
                        // After r = 6 the carry holds a whole seventh-bit septet, so an extra char
                        // is written after this one, without the '@'/'$' mapping.
                        flag = true;
                        break;
                }
                i++;
                i1++;
                if (flag)
                {
                    flag = false;
                    dest[k1] = Convert.ToChar(k);
                    k1++;
                }
            }
            // IncomingMsg is later trimmed of its trailing '\0' chars by cutinvalid.
            dest[k1] = '\0';
        }
        #endregion

        #region DbyteToStr
        /// <summary>
        /// Copies length chars of str into dest, dropping a zero char only at even positions; odd
        /// positions are always kept. Example: {0,'A',0,'B'} with length 4 gives "AB".
        /// </summary>
        private void DbyteToStr(char[] dest, char[] str, byte length)
        {
            int i = 0;
            var v = new Div_t();
            var i1 = 0;
            var k = 0;
            i = 0;
            for (; i < length; i++)
            {
                v = Div(i, 2);
                switch (v.rem)
                {
                    case 0:
                        if (str[i1] != 0)
                        {
                            dest[k] = str[i1];
                            k++;
                        }
                        break;
                    case 1:
                        dest[k] = str[i1];
                        k++;
                        break;
                }
                i1++;
            }
            dest[k] = '\0';
        }
        #endregion

        #region ProcessIncomingPDU
        /// <summary>
        /// Parses an incoming PDU laid out as an SMS-DELIVER, given as hex text: i walks msgs two
        /// chars per octet and skips the fields not needed. It fills CallerNumber, stores the text
        /// in IncomingMsg and the coding value in m_CurrentDCS, and sets bStart so OnDataAnalysis
        /// knows whether to raise ReceiveDateEvent; any exception clears bStart.
        /// </summary>
        private void ProcessIncomingPDU(char[] msgs, char[] CallerNumber)
        {
            try
            {
                var i = 0;
                var datatmp = new char[5];
                byte SMSCLen, TPDLen, PID, TPUDL;
                Div_t v;
                var v_MessageData = new char[MAX_MESSAGE_LENGTH];

                //***** get SMSC data
                strncpy(datatmp,0,msgs,i,2);
                // This octet counts the service-center octets after it, so i moves past it (2
                // chars) and then 2 chars per counted octet. Example: "07" gives 7, so i becomes
                // 16.
                SMSCLen=ahextoi(datatmp);
                // skip service center length, type of address and number
                i=i+SMSCLen*2+2;

                //***** skip first octet 
                i+=2;

                //***** get TP-OA length
                strncpy(datatmp,0,msgs,i,2);
                // The originating address length counts digits, not octets.
                TPDLen=ahextoi(datatmp);
                i+=2;
                
                //***** Get the TypeOfAddress data
                strncpy(datatmp, 0, msgs, i, 2);
                var org = new string(datatmp);
                // The two chars are parsed as a decimal number and compared with 0x51 (81), so
                // type "81" marks a local number and anything else, such as "91", an international
                // one.
                var tmp = Convert.ToInt32(org);
                if (tmp==0x51)
                    m_bLocalNum = true;
                else
                    m_bLocalNum = false;
                i+=2;


                //***** get phone number
                v=Div(TPDLen,2);//received TPDLen/2
                // An odd digit count has an 'F' filler in the PDU, so one more char is read.
                // Example: 11 digits take 12 chars.
                if (v.rem!=0)
                    TPDLen=Convert.ToByte(TPDLen+1);

                // CallerNumber must be zero past the copied chars, since SwapPhoneNumber stops at
                // the first '\0'.
                strncpy(CallerNumber,0,msgs,i,TPDLen); // get the sender phone number
                SwapPhoneNumber(CallerNumber);          // swap the number
                if (!m_bLocalNum) { Array.Copy(CallerNumber, 0, CallerNumber, 1, CallerNumber.Length - 1); CallerNumber[0] = '+'; } // type 91: international, given with its "+"
                i=i+TPDLen;

                //***** skip flags
                i+=2;

                //***** get data coding scheme
                strncpy(datatmp,0,msgs,i,2);
                // Parsed as decimal, which gives the same value as hex for the two codings handled
                // below, "00" and "08".
                PID=Convert.ToByte(new string(datatmp));
                i+=2;

                //***** skip TimeStamp
                i+=14;

                //***** get PDU length
                strncpy(datatmp,0,msgs,i,2);
                TPUDL=ahextoi(datatmp);
                i+=2;

                //***** Transfer 8bit data to string
                byte is7bit=TransStringToHex(v_MessageData,msgs,i);
                
                m_CurrentDCS = PID;

                //*****  Process the message
                if (PID==0)	//7-bit data
                {
                    // A fresh buffer for each message, so no chars are left over from an earlier,
                    // longer message.
                    IncomingMsg = new char[MAX_MESSAGE_LENGTH];
                    SeptetsToStr(IncomingMsg, v_MessageData, is7bit);
                    m_MessageLength = is7bit;
                }
                else if (PID==0x08) //unicode
                {
                    // The PDU carries UCS2 high byte first; CharTobyte swaps each pair so
                    // little-endian Encoding.Unicode reads them. Example: 00 41 becomes 41 00 and
                    // gives 'A'.
                    byte[] tempbyte = CharTobyte(v_MessageData);
                    // The 500 bytes give 250 chars with trailing zeros, which cutinvalid removes
                    // before the event.
                    IncomingMsg = Encoding.Unicode.GetChars(tempbyte);
                }
                bStart = true;
            }
            catch
            {
                bStart = false;
            }
        }
        #endregion
        #region CharTobyte
        /// <summary>
        /// Narrows chars to bytes and swaps each pair: data[0] goes to temp[1], data[1] to temp[0],
        /// and so on. data.Length must be even, and each char must be below 256 for Convert.ToByte.
        /// </summary>
        private byte[] CharTobyte(char[] data)
        {
            byte[] temp = new byte[data.Length];
            for (int i = 0; i < temp.Length; i++)
            {
                if (i % 2 == 0)
                {
                    temp[i + 1] = Convert.ToByte(data[i]);
                }
                else
                {
                    temp[i - 1] = Convert.ToByte(data[i]);
                }
            }
            return temp;
        }
        #endregion
        #region OnDataAnalysis
        /// <summary>
        /// Handles one complete line from the modem and returns 0 when it completes. It closes the
        /// reply watchdog, then looks at the line and at m_SendMsg. An OK moves setup on, confirms
        /// AT+CNMI as status 0, or confirms a sent message. Other lines answer the storage,
        /// operator and signal queries, or are the '&gt;' prompt, send errors, or incoming
        /// messages.
        /// </summary>
        private int OnDataAnalysis(string pString)
        {
            object syncObj = new object();
            syncObj = new Object();
            bool lockWasTaken = false;
            try
            {
                System.Threading.Monitor.Enter(syncObj, ref lockWasTaken);

                Int16 errorcode;
                OUTMESSAGE outmess;

                // Stored before anything is sent, because SendCommandMsg reads it to tell a
                // command from a message body.
                m_RespondMsg = pString;
                tCheckModemTimeOut.Close();

                tChecKGSMSignal.Close();
                tChecKGSMSignal.Start();

                // IndexOf(...) == 0 throughout means the line starts with that text.
                if (m_RespondMsg.IndexOf("OK") == 0)
                {
                    // While the setup list is not empty, every OK is taken as an answer during
                    // setup.
                    if (m_InitModeCommandList.Count != 0)
                    {
                        // The head is removed only if m_SendMsg still holds a setup command. If a
                        // signal query went out in between, m_SendMsg holds that query, so the
                        // head stays and is sent again.
                        if ((m_SendMsg.IndexOf("ate") == 0) || (m_SendMsg.IndexOf("AT+CMEE=") == 0)
                            || (m_SendMsg.IndexOf("AT+CSCA=") == 0) || (m_SendMsg.IndexOf("AT+CMGF") == 0)
                            || (m_SendMsg.IndexOf("AT+CPMS=") == 0))
                            m_InitModeCommandList.RemoveAt(0);
                        if (m_InitModeCommandList.Count != 0)
                        {
                            string strCommand = m_InitModeCommandList[0];
                            // The placeholder becomes AT+CSCA= followed by m_SMSServiceCenter in
                            // double quotes.
                            if (string.Compare(strCommand, "AT+CSCA=") == 0)
                            {
                                m_SendMsg = "AT+CSCA=\"";
                                m_SendMsg += m_SMSServiceCenter;
                                m_SendMsg += "\"";
                                SendCommandMsg(m_SendMsg);
                            }
                            else
                            {
                                m_SendMsg = strCommand;
                                SendCommandMsg(m_SendMsg);
                            }
                        }
                        else
                        {
                            // Once the init list is empty, AT+CNMI=2,2,0,0,0 asks for incoming
                            // messages to be pushed to the port, whether or not the SIM holds
                            // stored messages.
                            if (m_iSIMCount != 0)
                            {
                                if(m_iSIMCount==0)
                                {
                                    m_InitModeCommandList.Add("AT+CNMI=2,2,0,0,0");
                                    string strCommand = m_InitModeCommandList[0];
                                    m_SendMsg = strCommand;
                                }
                                else
                                {
                                    m_SendMsg = "AT+CNMI=2,2,0,0,0";
                                }
                                SendCommandMsg(m_SendMsg);
                            }
                            else
                            {
                                m_SendMsg = "AT+CNMI=2,2,0,0,0";
                                SendCommandMsg(m_SendMsg);
                            }
                        }
                        // Each setup step restarts the one-second watchdog, including the step
                        // that sends AT+CNMI.
                        tCheckModemTimeOut.Start();
                    }
                    else
                    {
                        // With the setup list empty, an OK after AT+CNMI means setup is done, and
                        // status 0 is reported.
                        if (m_SendMsg.IndexOf("AT+CNMI") != -1)
                        {
                            errorcode = 0;
                            CommStatusEvent(errorcode);
                        }
                        else
                        {
                            // "SENDMSG" is the marker set when a body was written, so this OK
                            // confirms the head of the queue. Its timer is closed, it is removed,
                            // the next message starts with AT+CMGS, and m_SendID is reported with
                            // 0.
                            if (m_SendMsg.IndexOf("SENDMSG") == 0)
                            {
                                tCheckSend.Close();
                                if(m_MessageList.Count>0)
                                m_MessageList.RemoveAt(0);
                                if (m_MessageList.Count != 0)
                                {
                                    outmess = (OUTMESSAGE)m_MessageList[0];
                                    m_SendMsg = "AT+CMGS=" + outmess.m_CommandLength;
                                    SendCommandMsg(m_SendMsg);
                                }
                                errorcode = 0;
                                MessageSendEvent(m_SendID, errorcode);
                            }
                        }
                    }
                }
                else
                {
                    int first, sec;
                    // Example: "+CPMS: 3,20,3,20" has a first number of 3, so m_iSIMCount becomes
                    // 20, the second number; a first number of 0 leaves it at 0.
                    if (m_RespondMsg.IndexOf("+CPMS: ") != -1)
                    {
                        first = m_RespondMsg.IndexOf(" ");
                        sec = m_RespondMsg.IndexOf(",", first);
                        m_iSIMCount = 0;
                        if (Convert.ToInt32(m_RespondMsg.Substring(first + 1, sec - first - 1)) != 0)
                        {
                            first = sec;
                            sec = m_RespondMsg.IndexOf(",", first + 1);
                            m_iSIMCount = Convert.ToInt32(m_RespondMsg.Substring(first + 1, sec - first - 1));
                        }
                    }
                    else if (m_RespondMsg.IndexOf("+COPS: ") != -1)
                    {
                        errorcode = 0;
                        // An answer with no comma names no operator and is reported as 620.
                        // Example: "+COPS: 0" gives 620, while "+COPS: 0,0,\"name\"" leads to
                        // AT+CSQ.
                        if (m_RespondMsg.IndexOf(",") == -1)
                        {
                            errorcode = NO_SIGNAL;
                            CommStatusEvent(errorcode);
                        }
                        else
                        {
                            m_SendMsg = "AT+CSQ";
                            SendCommandMsg(m_SendMsg);
                            tCheckModemTimeOut.Start();
                        }
                    }
                    else if (m_RespondMsg.IndexOf("+CSQ: ") != -1)
                    {
                        errorcode = 0;
                        // The text between ':' and the first comma is the signal level, and
                        // Convert.ToInt32 accepts its leading space. Example: "+CSQ: 15,99" gives
                        // status 0, while "+CSQ: 5,99" or "+CSQ: 99,99" gives 630, since 99 means
                        // an unknown level.
                        first = m_RespondMsg.IndexOf(":");
                        sec = m_RespondMsg.IndexOf(",", first);
                        string str = m_RespondMsg.Substring(first + 1, sec - first - 1);
                        if ((Convert.ToInt32(str) > 7) && (Convert.ToInt32(str) != 99))
                            CommStatusEvent(errorcode);
                        else
                        {
                            errorcode = LOW_SIGNAL;
                            CommStatusEvent(errorcode);
                        }
                    }
                    else if (m_RespondMsg.IndexOf(">") == 0)
                    {
                        // The '>' prompt answers AT+CMGS. The send watchdog starts, m_SendMsg
                        // becomes the SENDMSG marker for the coming OK, m_SendID records the
                        // message in flight, and its body is written; since m_RespondMsg starts
                        // with '>', SendCommandMsg treats it as a body.
                        tCheckSend.Start();
                        outmess = (OUTMESSAGE)m_MessageList[0];
                        m_SendMsg = "SENDMSG";
                        m_SendID = outmess.MsgID;
                        SendCommandMsg(outmess.OutputCommand);
                    }
                    else if (m_RespondMsg.IndexOf("+CMS ERROR") == 0)
                    {
                        // The number after ':' becomes the error code. Example: "+CMS ERROR: 42"
                        // reports 42 for the message in flight, which is then dropped while the
                        // next one starts.
                        int iCase = m_RespondMsg.IndexOf(":");
                        string strTmp = m_RespondMsg.Substring(iCase + 1);
                        strTmp = strTmp.Trim();
                        errorcode = Convert.ToInt16(strTmp);
                        tCheckSend.Close();
                        if (m_MessageList.Count != 0)
                        {
                            m_MessageList.RemoveAt(0);
                            if (m_MessageList.Count != 0)
                            {
                                outmess = (OUTMESSAGE)m_MessageList[0];
                                m_SendMsg = "AT+CMGS=" + outmess.m_CommandLength;
                                SendCommandMsg(m_SendMsg);
                            }
                            MessageSendEvent(m_SendID, errorcode);
                        }
                    }
                    else if (m_RespondMsg.IndexOf("+CMT") == 0)
                    {
                        // In text mode the +CMT header carries the sender in its first pair of
                        // double quotes, kept in InComePhone for the text line that follows.
                        // Example: +CMT: "X",,"..." gives X. In PDU mode the header is passed
                        // over, and the PDU line after it falls into the next branch.
                        if (m_CommunicationMode == 1)
                        {
                            InComePhone = m_RespondMsg;
                            char ch = '"';
                            int index;
                            index = InComePhone.IndexOf(ch);
                            InComePhone = InComePhone.Substring(index + 1);
                            index = InComePhone.IndexOf(ch);
                            InComePhone = InComePhone.Substring(0, index);
                        }
                    }
                    else if (m_RespondMsg.IndexOf("+CM") == -1)
                    {
                        // Any other line without "+CM" counts as message content: in PDU mode it
                        // is parsed as a PDU, and in text mode it is the text of the message the
                        // last +CMT announced.
                        if (m_CommunicationMode == 0)
                        {
                            char[] phone = new char[100];
                            char[] data = new char[m_RespondMsg.Length];
                            data = m_RespondMsg.ToCharArray();
                            ProcessIncomingPDU(data, phone);
                            char[] datatemp = new char[strlen(data)];
                            strncpy(datatemp, 0, data, 0, strlen(data));
                            m_RespondMsg = new string(datatemp);
                            char[] phonetemp = new char[strlen(phone)];
                            strncpy(phonetemp, 0, phone, 0, strlen(phone));
                            string InputPhone = new string(phonetemp);
                            // bStart is the success flag from ProcessIncomingPDU, and cutinvalid
                            // drops the '\0' fill after the text.
                            if (bStart)
                                ReceiveDateEvent(cutinvalid(IncomingMsg), InputPhone);
                        }
                        else if (InComePhone != "") // a line before any +CMT, such as the echo of ate0, is no message
                        {
                            string InputPhone = InComePhone;
                            ReceiveDateEvent(m_RespondMsg, InputPhone);
                        }
                    }
                }
                m_RespondMsg.Remove(0);

            }
            finally
            {
                if (lockWasTaken) System.Threading.Monitor.Exit(syncObj);
            }
            return 0;
        }
        #endregion
        /// <summary>
        /// Returns data up to and including its last nonzero char, keeping any zeros before it.
        /// Example: {'h','i',0,0} gives "hi", and all zeros give "".
        /// </summary>
        private string cutinvalid(char[] data)
        {
            for (int i = data.Length - 1; i >= 0; i--)
            {
                char temp = '\0';
                temp = '\0';
                if (data[i].CompareTo(temp) != 0)
                {
                    char[] newdata = new char[i+1];
                    for (int j = 0; j < newdata.Length; j++)
                    {
                        newdata[j] = data[j];
                    }
                    return new string(newdata);
                }
            }
            return "";
        }
        #region Port_ReceivedData
        public delegate void CommStatusEventHandler(Int32 ErrorCode);

        /// <summary>
        /// Gets 0 once setup is done or the signal is adequate, 610 when a second passes with no
        /// reply, 620 when no operator is named, and 630 for a weak or unknown signal. It is raised
        /// from timer or receive threads.
        /// </summary>
        public event CommStatusEventHandler CommStatusEvent;
        public delegate void MessageSendEventHandler(Int16 SendID, Int16 ErrorCode);

        /// <summary>
        /// Gets the ID that SendData returned, with 0 when sent, 600 when no result came within 20
        /// seconds, or the number from +CMS ERROR.
        /// </summary>
        public event MessageSendEventHandler MessageSendEvent;
        public delegate void ReceiveDateEventHandler(string IncomingMsg, string Phone);

        /// <summary>
        /// Gets the message text and the sender number; in text mode the text is one received line.
        /// </summary>
        public event ReceiveDateEventHandler ReceiveDateEvent;
        byte[] lpBuf;
        /// <summary>
        /// Holds the part of a line between receive calls, since one line can arrive split across
        /// several reads.
        /// </summary>
        string TempStr = "";
        /// <summary>
        /// Only the thread stored here keeps polling, so starting a new one ends the loop of an
        /// older one.
        /// </summary>
        private Thread MonoPoll = null;
        /// <summary>
        /// Checks BytesToRead every 20 ms and hands waiting data to Port_ReceivedData; it stops
        /// when the port closes or another poll thread replaces it, and any error only causes
        /// another 20 ms wait.
        /// </summary>
        private void PollPort()
        {
            while (port.IsOpen && MonoPoll == Thread.CurrentThread)
            {
                try
                {
                    if (port.BytesToRead > 0)
                        Port_ReceivedData(port, null);
                    else
                        Thread.Sleep(20);
                }
                catch
                {
                    Thread.Sleep(20);
                }
            }
        }
        /// <summary>
        /// Splits the byte stream into lines for OnDataAnalysis. A CR ends a line and LF is
        /// dropped; a line that starts with '&gt;' is passed on as soon as the next byte arrives,
        /// and that byte is dropped. Empty lines and zero bytes at a line start are skipped.
        /// Example: "\r\nOK\r\n" gives one call with "OK", and "&gt; " gives "&gt;".
        /// </summary>
        private void Port_ReceivedData(object sender, SerialDataReceivedEventArgs e)
        {
            lpBuf = new byte[4028];
            byte[] tempBuff = new byte[1];
            int nBytesRead = port.Read(lpBuf, 0, 4028);
            for (int nIndex = 0; nIndex < nBytesRead; nIndex++)
            {
                if ((((lpBuf[nIndex] == 13) ||
                        (TempStr.IndexOf(">") == 0)) &&
                        (TempStr.Length > 0)))
                {
                        OnDataAnalysis(TempStr);
                        TempStr =TempStr.Remove(0);
                }
                else if ((lpBuf[nIndex] != 13) &&
                        (lpBuf[nIndex] != 10))
                {
                    int len = TempStr.Length;
                    if ((len == 0) && (lpBuf[nIndex] == 0))
                    {
                        TempStr = TempStr.Remove(0);
                    }
                    else
                    {
                        tempBuff[0] = lpBuf[nIndex];
                        // Each byte is decoded on its own with the system default encoding.
                        TempStr += Encoding.Default.GetString(tempBuff);
                    }
                }
            }
        }
#endregion  
        #region CheckMessageDCS
        /// <summary>
        /// Returns 0, and SendData passes its byte[] here, so every message SendData builds goes
        /// down the DCS 0 (7-bit) branch.
        /// </summary>
        private byte CheckMessageDCS(byte[] Message)
        {
            return 0;
        }

        /// <summary>
        /// Looks for a two-byte pair: a char from 161 to 249 followed by one from 64 to 255 returns
        /// 8 (UCS2). An ASCII char resets the search, and with no such pair the result is 0.
        /// </summary>
        private byte CheckMessageDCS(char[] Message)
        {
            bool find = false;
            int i = 0;
            while (i<=Message.GetUpperBound(0) && Message[i]!=0)
            {
                if (Message[i] <= 127)
                {
                    find = false;
                    i++;
                }
                else if (Message[i] >= (char)161 && Message[i] <= (char)249 && !find)
                {
                    i++;
                    find = true;
                }
                else if (find)
                {
                    if (Message[i] >= (char)64 && Message[i] <= (char)255)
                        return 8;
                    find = false;
                    i++;
                }
            }
            return 0;
        }
        #endregion

        #region GetHighByte
        /// <summary>
        /// Returns the uppercase hex digit of the high nibble, and GetLowByte does the low one.
        /// Example: 0x91 gives '9' and '1'.
        /// </summary>
        private char GetHighByte(byte src)
        {
            byte dest = src;
            dest = Convert.ToByte(dest >> 4);
            if (dest < 10)
                return Convert.ToChar(dest + '0');
            else if (dest < 16)
                return Convert.ToChar(dest - 10 + 'A');
            else
                return Convert.ToChar(0x20);
        }
        #endregion
        #region GetLowByte
        private char GetLowByte(byte src)
        {
            byte dest = src;
            dest = Convert.ToByte(dest & 0x0f);
            if (dest < 10)
                return Convert.ToChar(dest + '0');
            else if (dest < 16)
                return Convert.ToChar(dest - 10 + 'A');
            else
                return Convert.ToChar(0x20);
        }
        #endregion
        #region SMSHeader
        /// <summary>
        /// Writes the hex header of an outgoing PDU into dest from index 0: a fixed six-char
        /// prefix, the address length in digits, the address type, the digits with an 'F' for an
        /// odd count and each pair swapped, then PID, DCS and user data length as two hex chars
        /// each. Example: "12345", 0x81, 0, 0, 2 give "000102" "05" "81" "2143F5" "000002".
        /// </summary>
        private void SMSHeader(char[] dest, char[] addressno, byte TypeOfAddress, byte PID, byte DCS, byte UserDataLength)
        {
            byte addrlen;
            char[] datatmp = new char[20];
            Div_t v;
            char charx;
            byte j;
            var i = 0;
            string temp= "000102";
            char[] tempchar=new char[temp.Length];
            tempchar = temp.ToCharArray();
            strncpy(dest, 0,tempchar,0,6);
            i += 6;

            // strlen counts every char, so a '+' must be removed before this call, as
            // ConvertSMSPDUformat does for DCS 0.
            addrlen = Convert.ToByte(strlen(addressno));

            dest[i] = GetHighByte(addrlen);
            i += 1;
            dest[i] = GetLowByte(addrlen);
            i += 1;

            dest[i] = GetHighByte(TypeOfAddress);
            i += 1;
            dest[i] = GetLowByte(TypeOfAddress);
            i += 1;

            strncpy(datatmp, 0, addressno, 0, strlen(addressno));
            // An odd count gets an 'F' so the digits fill whole octets; datatmp has 20 chars, so
            // the digits, the filler and a terminator must fit.
            v = Div(addrlen, 2);
            if (v.rem != 0)
            {
                datatmp[addrlen] = 'F';
                datatmp[addrlen + 1] = '\0';
            }
            j = 0;
            // Swaps each pair in place: "12345F" becomes "2143F5".
            for (; j < addrlen;j=Convert.ToByte(j+2))
            {
                charx = datatmp[j];
                datatmp[j] = datatmp[j + 1];
                datatmp[j + 1] = charx;
            }

            strncpy(dest, i, datatmp, 0, strlen(datatmp));
            i = i + strlen(datatmp);

            // datatmp is reused for the last six hex chars, and index 6 gets '\0' so strlen gives
            // 6.
            datatmp[0] = GetHighByte(PID);
            datatmp[1] = GetLowByte(PID);
            datatmp[2] = GetHighByte(DCS);
            datatmp[3] = GetLowByte(DCS);
            datatmp[4] = GetHighByte(UserDataLength);
            datatmp[5] = GetLowByte(UserDataLength);
            datatmp[6] = '\0';

            strncpy(dest, i, datatmp, 0, strlen(datatmp));
        }
        #endregion
        #region TransSpecialChar
        /// <summary>
        /// Reverse of TransNormalChar: '@' (0x40) becomes GSM code 0 and '$' (0x24) code 2 before
        /// packing.
        /// </summary>
        private char TransSpecialChar(byte charx)
        {
            if (charx == 0x40)
                return Convert.ToChar(0x00);
            else if (charx == 0x24)
                return Convert.ToChar(0x02);
            else
                return Convert.ToChar(charx);
        }
        #endregion
        #region TransSpecialChar
        /// <summary>
        /// Char overload of the same mapping, used when packing chars.
        /// </summary>
        private char TransSpecialChar(char charx)
        {
            if (charx == '@')
                return Convert.ToChar(0x00);
            else if (charx == '$')
                return Convert.ToChar(0x02);
            else
                return Convert.ToChar(charx);
        }
        #endregion
        #region StrToSeptets
        /// <summary>
        /// Packs 7-bit chars into octets, the reverse of SeptetsToStr, and returns the octet count.
        /// di counts the low bits of str[i] already used: each octet is str[i] &gt;&gt; di joined
        /// with str[i+1] shifted left by 7 - di. Once di reaches 7, str[i] went wholly into the
        /// previous octet and is skipped.
        /// </summary>
        private int StrToSeptets(char[] dest, byte[] str)
        {
            int in1 = 0;
            int i = 0;
            var index = 0;
            var di = 0;
            while ((i<=str.GetUpperBound(0)) &&(str[i]!=0))
            {
                if (di == 7)
                {
                    di = 0;
                    i++;
                }
                else
                {
                    in1 = i + 1;
                    // A char with no successor is shifted by di and written alone; index only
                    // moves here when di is 0, and the return below adds the missing one
                    // otherwise.
                    if (((in1 > str.GetUpperBound(0)) || (str[in1] == 0)) & (di < 7))
                    {
                        dest[index] = Convert.ToChar(TransSpecialChar(str[i]) >> di);
                        if (di == 0)
                            index++;
                    }
                    else
                    {
                        switch (di)
                        {
                            case 0:
                                // Example: "hi" gives 'h' (0x68) joined with 'i' (0x69) << 7, so
                                // 0xE8. Then 'i' alone >> 1 gives 0x34, and 2 is returned.
                                dest[index] = Convert.ToChar(Convert.ToChar(TransSpecialChar(str[in1]) << 7) & 0xFF | TransSpecialChar(str[i]));
                                index++;
                                di++;
                                break;
                            case 1:
                                dest[index] = Convert.ToChar(Convert.ToChar(TransSpecialChar(str[in1]) << 6) & 0xFF | TransSpecialChar(str[i]) >> 1);
                                index++;
                                di++;
                                break;
                            case 2:
                                dest[index] = Convert.ToChar(Convert.ToChar(TransSpecialChar(str[in1]) << 5) & 0xFF | TransSpecialChar(str[i]) >> 2);
                                index++;
                                di++;
                                break;
                            case 3:
                                dest[index] = Convert.ToChar(Convert.ToChar(TransSpecialChar(str[in1]) << 4) & 0xFF | TransSpecialChar(str[i]) >> 3);
                                index++;
                                di++;
                                break;
                            case 4:
                                dest[index] = Convert.ToChar(Convert.ToChar(TransSpecialChar(str[in1]) << 3) & 0xFF | TransSpecialChar(str[i]) >> 4);
                                index++;
                                di++;
                                break;
                            case 5:
                                dest[index] = Convert.ToChar(Convert.ToChar(TransSpecialChar(str[in1]) << 2) & 0xFF | TransSpecialChar(str[i]) >> 5);
                                index++;
                                di++;
                                break;
                            case 6:
                                dest[index] = Convert.ToChar(Convert.ToChar(TransSpecialChar(str[in1]) << 1) & 0xFF | TransSpecialChar(str[i]) >> 6);
                                index++;
                                di++;
                                break;
                        }
                    }
                    i++;
                }
            }
            if (di == 0)
                return index;
            else
                return index + 1;
        }
        #endregion
        #region StrToSeptets
        /// <summary>
        /// Same packing for chars, used by the char[] ConvertSMSPDUformat; each char has to fit in
        /// 7 bits for the octets to come out right.
        /// </summary>
        private int StrToSeptets(char[] dest, char[] str)
        {
            int in1 = 0;
            int i = 0;
            var index = 0;
            var di = 0;
            while ((i <= str.GetUpperBound(0)) && (str[i] != 0))
            {
                if (di == 7)
                {
                    di = 0;
                    i++;
                }
                else
                {
                    in1 = i + 1;
                    if (((in1 > str.Length-1) || (str[in1] == 0)) & (di < 7))
                    {
                        dest[index] = Convert.ToChar(TransSpecialChar(str[i]) >> di);
                        if (di == 0)
                            index++;
                    }
                    else
                    {
                        switch (di)
                        {
                            case 0:
                                dest[index] = Convert.ToChar(Convert.ToChar(TransSpecialChar(str[in1]) << 7) & 0xFF | TransSpecialChar(str[i]));
                                index++;
                                di++;
                                break;
                            case 1:
                                dest[index] = Convert.ToChar(Convert.ToChar(TransSpecialChar(str[in1]) << 6) & 0xFF | TransSpecialChar(str[i]) >> 1);
                                index++;
                                di++;
                                break;
                            case 2:
                                dest[index] = Convert.ToChar(Convert.ToChar(TransSpecialChar(str[in1]) << 5) & 0xFF | TransSpecialChar(str[i]) >> 2);
                                index++;
                                di++;
                                break;
                            case 3:
                                dest[index] = Convert.ToChar(Convert.ToChar(TransSpecialChar(str[in1]) << 4) & 0xFF | TransSpecialChar(str[i]) >> 3);
                                index++;
                                di++;
                                break;
                            case 4:
                                dest[index] = Convert.ToChar(Convert.ToChar(TransSpecialChar(str[in1]) << 3) & 0xFF | TransSpecialChar(str[i]) >> 4);
                                index++;
                                di++;
                                break;
                            case 5:
                                dest[index] = Convert.ToChar(Convert.ToChar(TransSpecialChar(str[in1]) << 2) & 0xFF | TransSpecialChar(str[i]) >> 5);
                                index++;
                                di++;
                                break;
                            case 6:
                                dest[index] = Convert.ToChar(Convert.ToChar(TransSpecialChar(str[in1]) << 1) & 0xFF | TransSpecialChar(str[i]) >> 6);
                                index++;
                                di++;
                                break;
                        }
                    }
                    i++;
                }
            }
            if (di == 0)
                return index;
            else
                return index + 1;
        }
        #endregion
        #region TransHexString
        /// <summary>
        /// Writes two uppercase hex chars for each of the first size chars of source and ends dest
        /// with '\0', so dest needs 2 * size + 1 chars. Example: {0xE8, 0x34} gives "E834".
        /// </summary>
        private void TransHexString(char[] dest, char[] source, int size)
        {
            int i;
            var j = 0;

            i = 0;
            for (; i < size; i++)
            {
                dest[j] = GetHighByte(Convert.ToByte(source[i]));
                j++;
                dest[j] = GetLowByte(Convert.ToByte(source[i]));
                j++;
            }
            dest[j] = '\0';
        }
        #endregion
        #region ConvertMessageToUSC2
        /// <summary>
        /// Builds two-byte units from code page bytes: an ASCII byte becomes 0x00 followed by
        /// itself, while a byte above 127 and the byte after it are copied unchanged. Returns the
        /// count of bytes written. Example: "A" gives 00 41 and 2.
        /// </summary>
        private int ConvertMessageToUSC2(char[] dest, byte[] userdata)
        {
            int i = 0;
            var j = 0;
            var low = true;
            byte size = 0;

            while ((j<=userdata.GetUpperBound(0))&&(userdata[j]!=0))
            {
                if (low)
                {
                    if (userdata[j] <= 127)
                    {
                        dest[i] = Convert.ToChar(0x00);
                        i++;
                        size++;
                        dest[i] = Convert.ToChar(userdata[j]);
                        i++;
                        size++;
                        low = true;
                    }
                    else
                    {
                        dest[i] = Convert.ToChar(userdata[j]);
                        i++;
                        size++;
                        low = false;
                    }
                }
                else
                {
                    dest[i] = Convert.ToChar(userdata[j]);
                    i++;
                    size++;
                    low = true;
                }
                j++;
            }
            return size;
        }
        #endregion
        private char GetHighByte(char src)
        {
            char dest = src;
            dest = Convert.ToChar(dest >> 8);
            return dest;
        }
        private char GetLowByte(char src)
        {
            char dest = src;
            dest = Convert.ToChar(dest & 0xff);
            return dest;
        }
        #region ConvertMessageToUSC2
        /// <summary>
        /// Writes each char as its high byte, then its low byte, which is UCS2 in the high-first
        /// order a PDU carries, and returns twice the char count. Example: "Ab" gives 00 41 00 62
        /// and 4.
        /// </summary>
        private int ConvertMessageToUSC2(char[] dest, char[] userdata)
        {
            int length=strlen(userdata);
            int k = 0;
            for (int i = 0; i < length; i++)
            {
                    dest[k] = GetHighByte(userdata[i]);
                    k++;
                    dest[k] = GetLowByte(userdata[i]);
                    k++;
            }
            return k;
        }
        #endregion
        #region ConvertSMSPDUformat
        /// <summary>
        /// Byte overload of the char[] version below; its 7-bit path packs code page bytes.
        /// </summary>
        private int ConvertSMSPDUformat(char[] dest,
            byte[] userdata, byte DCS,
            char[] SMSBaseNumber)
        {
            char[] temp = new char[MAX_SMS_LENGTH];

            char[] temp1 = new char[MAX_SMS_LENGTH];
            var i = 0;
            switch (DCS)
            {
                case 0: //english
                    string localnum = new string(SMSBaseNumber);
                    int first = localnum.IndexOf('+');
                    if (first!=-1)
                    {
                        localnum = localnum.Remove(first, 1);
                        SMSBaseNumber = new char[localnum.Length];
                        SMSBaseNumber = localnum.ToCharArray();
                        SMSHeader(dest, SMSBaseNumber, 0x91, 0, DCS, Convert.ToByte(strlen(userdata)));
                    }
                    else
                        SMSHeader(dest, SMSBaseNumber, 0x81, 0, DCS, Convert.ToByte(strlen(userdata)));
                    i = StrToSeptets(temp, userdata);
                    TransHexString(temp1, temp, i);
                    strncpy(OutputCommand, strlen(OutputCommand), temp1, 0, strlen(temp1));
                    i = strlen(OutputCommand);
                    OutputCommand[i] = Convert.ToChar(0x1A);
                    OutputCommand[i + 1] = '\0';
                    i = i >> 1;
                    break;
                case 0x08://unicode
                    SMSHeader(dest, SMSBaseNumber, 0x91, 0, DCS, Convert.ToByte(i));
                    TransHexString(temp1, temp, i);
                    strncpy(OutputCommand, strlen(OutputCommand),temp1, 0, strlen(temp1));
                    i = strlen(OutputCommand);
                    OutputCommand[i] = Convert.ToChar(0x1A);
                    OutputCommand[i + 1] = '\0';
                    i = i >> 1;
                    break;
            }
            return i;
        }
        #endregion
        #region ConvertSMSPDUformat
        /// <summary>
        /// Builds the whole outgoing PDU as hex text. SMSHeader writes the header into dest, and
        /// the user data hex is appended to OutputCommand where its text ends, so dest must be
        /// OutputCommand, zero-filled beforehand, as SendData arranges. 0x1A follows the hex to end
        /// the body at the prompt, and the return is the hex length before it halved, the PDU's
        /// octet count.
        /// </summary>
        private int ConvertSMSPDUformat(char[] dest,
            char[] userdata, byte DCS,
            char[] SMSBaseNumber)
        {
            char[] temp = new char[MAX_SMS_LENGTH];
            char[] temp1 = new char[MAX_SMS_LENGTH];
            var i = 0;
            switch (DCS)
            {
                // For 7-bit text a '+' in the number is dropped and the type becomes 0x91,
                // otherwise 0x81; the length field is the char count, which is the number of
                // septets.
                case 0: //english
                    string localnum = new string(SMSBaseNumber);
                    int first = localnum.IndexOf('+');
                    if (first != -1)
                    {
                        localnum = localnum.Remove(first, 1);
                        SMSBaseNumber = new char[localnum.Length];
                        SMSBaseNumber = localnum.ToCharArray();
                        SMSHeader(dest, SMSBaseNumber, 0x91, 0, DCS, Convert.ToByte(strlen(userdata)));
                    }
                    else
                        SMSHeader(dest, SMSBaseNumber, 0x81, 0, DCS, Convert.ToByte(strlen(userdata)));
                    // Example: "hi" to "12345" packs to E8 34, whose hex "E834" goes after the
                    // 22-char header, giving 26 hex chars; 13 is returned.
                    i = StrToSeptets(temp, userdata);
                    TransHexString(temp1, temp, i);
                    
                    strncpy(OutputCommand, strlen(OutputCommand), temp1, 0, strlen(temp1));
                    i = strlen(OutputCommand);
                    OutputCommand[i] = Convert.ToChar(0x1A);
                    OutputCommand[i + 1] = '\0';
                    i = i >> 1;
                    break;
                case 0x08://unicode
                    // For UCS2 the length field is the byte count from ConvertMessageToUSC2, and
                    // the address type is set to 0x91.
                    i = ConvertMessageToUSC2(temp, userdata);
                    SMSHeader(dest, SMSBaseNumber, 0x91, 0, DCS, Convert.ToByte(i));
                    TransHexString(temp1, temp, i);
                    strncpy(OutputCommand, strlen(OutputCommand), temp1, 0, strlen(temp1));
                    i = strlen(OutputCommand);
                    OutputCommand[i] = Convert.ToChar(0x1A);
                    OutputCommand[i + 1] = '\0';
                    i = i >> 1;
                    break;
            }
            return i;
        }
        #endregion
        #endregion
        #region SendMessage
        /// <summary>
        /// One queued send: m_CommandLength is the argument of AT+CMGS (the PDU length in PDU mode,
        /// the phone number in text mode), OutputCommand is the body written after the '&gt;'
        /// prompt, and MsgID is the ID SendData returned.
        /// </summary>
        private struct OUTMESSAGE
        {
            public string m_CommandLength;
            public string OutputCommand;
            public Int16 MsgID;

        }
        /// <summary>
        /// Queues a message and returns its ID at once, or -1 for an empty phone number; the result
        /// comes later through MessageSendEvent with that ID. Only the head of the queue is in
        /// flight: a new message starts here only if the queue was empty, or else OnDataAnalysis or
        /// CheckSend starts it when the one before ends.
        /// </summary>
        public Int16 SendData(string message, string phoneNumber)
        {
            if (phoneNumber.Length > 0)
            {
                // A leading "+" stays: it makes the address international (0x91 in PDU mode).
            }
            else
            {
                return -1;
            }
            // Both increments run on each call. From 0 the first call returns 2 and the next 4;
            // after 254 comes 256, and then the pre-increment passes 255, the counter restarts at
            // 0, and that call returns 1.
            if (++m_MsgID > 255)
                m_MsgID = 0;
            m_MsgID++;

            byte[] bb_tmp = new byte[message.Length * 2];
            char[] cb_tmp = new char[message.Length*2];
            // These bytes only feed CheckMessageDCS(byte[]), which returns 0, so the char copy is
            // what gets encoded.
            bb_tmp = Encoding.GetEncoding(0).GetBytes(message);
            cb_tmp = message.ToCharArray();
            char[] phonechar= new char[phoneNumber.Length];
            phonechar=phoneNumber.ToCharArray();
            
            // Reset because ConvertSMSPDUformat appends at the current text end of OutputCommand.
            OutputCommand = new char[MAX_MESSAGE_LENGTH];
            // The conversion runs in both modes, but only PDU mode uses its result.
            m_CommandLength = ConvertSMSPDUformat(OutputCommand, cb_tmp, CheckMessageDCS(bb_tmp), phonechar);
            OUTMESSAGE mess = new OUTMESSAGE();
            if (m_CommunicationMode == 0)
            {
                // AT+CMGS counts the PDU without its leading service-center length octet, hence
                // one less: 13 in the example above becomes "12".
                mess.m_CommandLength = Convert.ToString(m_CommandLength - 1);
                mess.MsgID = m_MsgID;
                char[] cb_tmp1 = new char[MAX_MESSAGE_LENGTH];
                // The hex and its 0x1A are copied into a fresh zero-filled 500-char array, so the
                // string carries trailing '\0' chars; SendCommandMsg writes only up to the first
                // zero byte.
                strncpy(cb_tmp1, 0, OutputCommand, 0, strlen(OutputCommand));
                mess.OutputCommand = new string(cb_tmp1);

            }
            else if (m_CommunicationMode == 1)
            {
                // In text mode the raw number and text are queued, and SendCommandMsg adds the
                // Ctrl-Z after the text.
                mess.m_CommandLength = phoneNumber;
                mess.MsgID = m_MsgID;
                mess.OutputCommand = message;

            }
            m_MessageList.Add(mess);
            if (m_MessageList.Count == 1)
            {
                m_SendMsg = "AT+CMGS=" + mess.m_CommandLength;
                SendCommandMsg(m_SendMsg);
            }
            return m_MsgID;
        }
        #endregion
    }
}
