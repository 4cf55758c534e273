/*
 * Classifies an incoming U1EPA message from its raw bytes and connection type, and pulls out its
 * "$title:" prefix. The constructor sorts a message into acknowledgement, position report or
 * response, or leaves it as none. A position report is recognised by having at least 15
 * comma-separated fields, with field 13 parsing as a date-time.
 */
namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
    using System;
    using System.Collections.Generic;
    using System.Text;
    using Cydatro.AVLS.GHost.Utility;
    using Cydatro.AVLS.GHost.Utility.ByteStr;

    public class TU1EPA_Header
    {
        #region Build Msg Object

        #region Property: HeadeType

        protected EHeadeType FHeadeType;

        public EHeadeType HeadeType
        {
            get { return FHeadeType; }
        }

        #endregion

        #region Property: HeadeSize

        public int GetHeadSize()
        {
            return FHeaderSize;
        }

        #endregion

        #region Property: MsgType

        private EMsgType FMsgType = EMsgType.none;

        public TMsgType GetMsgType()
        {
            return new TU1EPA_MsgType(FMsgType);
        }

        #endregion

        #region Property: Tag

        private String FTag = "";

		public String Tag
		{
			get { return FTag; }
		}

		#endregion

        #region Property: MsgTitle

		private String FMsgTitle = "";

        public String MsgTitle
        {
            get { return FMsgTitle; }
        }
        #endregion

        #region Property: HeaderSize

        private int FHeaderSize = 0;

        #endregion

        #endregion

        public TU1EPA_Header(byte[] msg, EMsgConnectionType ConnectionType)
        {
            string HexTest;
            //Convert the data array to Hex String Text
            HexTest = TByteArray.ConvertToString(msg);
            FHeadeType = EHeadeType.U1EPA_GPRS;
            // Verify the message length
            if (msg.Length < 3)
                FMsgType = EMsgType.none;
            else
            {
                // verify the header prefix
                if (msg[0] == 0xFA && msg[1] == 0xF8)
                    FMsgType = EMsgType.U1EPA_Acknowledgement;
                else
                {
					//Differentiating the connection medium based on its type
					String Text;
					// TCP and UDP payloads are decoded as ASCII, SMS and console payloads as
					// UTF-16 (Unicode); the title comes from this decoded text.
					switch (ConnectionType)
					{
						case EMsgConnectionType.tcp:
						case EMsgConnectionType.udp:
							{
								Text = System.Text.Encoding.ASCII.GetString(msg);
								break;
							}
						case EMsgConnectionType.sms:
						case EMsgConnectionType.console:
							{
								Text = System.Text.Encoding.Unicode.GetString(msg);
								break;
							}
						// Any other connection type returns at once, leaving the type as none and
						// the title empty.
						default:
							{
								return;
							}
					}

                    //Trim Text，Get Identify String,Response information
					Text = Text.Trim();
					FMsgTitle = GetTitle(Text);

					HexTest = TByteArray.ASCIIFilter(HexTest, TByteArray.EFilterMode.Code1);

					//Divide the String With comma and put it to the vector
					List<string> s = TByteArray.divideSring(HexTest, ",");

					// verify the message type
					if (s.Count >= 15)
					{
						try
						{
							// Only whether this parse throws matters; the value is thrown away. A
							// throw, or fewer than 15 fields, makes the message a response.
							TByteArray.ConvertStringToDateTime(s[13]);
							FMsgType = EMsgType.U1EPA_PositionMsg;
						}
						catch
						{
							FMsgType = EMsgType.U1EPA_ResponseMsg;
						}
					}
					else
					{
						FMsgType = EMsgType.U1EPA_ResponseMsg;
					}
                }

            }
        }

        /// <summary>
        /// Returns the text between a leading '$' and the first ':', so "$GPS:ok" gives "GPS".
        /// Without '$' or ':' the result is empty, and "$:x" also gives an empty title.
        /// </summary>
        public static String GetTitle(string str)
        {
            if (str.Length > 0 && str[0] == '$')
            {
                int pos = str.IndexOf(':');
                if (pos > 0)
                    return str.Substring(1, pos - 1);
            }
            return "";
        }
    }
}
