/*
 * Search keys tell the connection center what to look for. Each subclass sets KeyType in its
 * constructor and carries one value. A connection's Identify switches on KeyType and casts the key
 * to read that value, so a key type that a connection does not handle simply fails to match.
 */
using System;
using Cydatro.AVLS.GHost.Utility.Common;
using System.Net;

namespace Cydatro.AVLS.GHost.Connection
{
    /// <summary>
    /// enum EKeyType用來知名搜尋條件型態是何種類型
    /// none             未定義
    /// IPAddress       IP地址
    /// PhoneNumber     自動機手機號碼
    /// UnitID          車機ID
    /// </summary>
    public enum EConnectionKeyType : int
    {
        none = 0,
        IPAddress = 1,
        PhoneNumber = 2,
        UnitID = 3,
        /// <summary>
        /// ComPort keys are answered only by console connections.
        /// </summary>
        ComPort = 4,
    }

    /// <summary>
    /// 用來判別連線資料庫中各個連線
    /// </summary>
    public abstract class TConnectionSearchKey
    {
        /// <summary>
        /// 鍵值型態
        /// </summary>
        public EConnectionKeyType KeyType;
    }

    /// <summary>
    /// Matched against TCP and UDP connections by address string and exact port.
    /// </summary>
    public class TConnectionSearchKey_IPAddress : TConnectionSearchKey
    {
        private IPAddress FIPAddr;
        private int FPort;

        public TConnectionSearchKey_IPAddress ( IPAddress IP , int Port )
        {
            KeyType = EConnectionKeyType.IPAddress;
            FIPAddr = IP;
            FPort = Port;
        }

        public IPAddress IPAddr { get { return FIPAddr; } }

        public int Port { get { return FPort; } }
    }

    /// <summary>
    /// 以ID作為鍵值
    /// </summary>
    public class TConnectionSearchKey_UnitID : TConnectionSearchKey
    {
        private TObjectUnit FUnitID;

        public TConnectionSearchKey_UnitID( TObjectUnit ID )
        {
            KeyType = EConnectionKeyType.UnitID;
            FUnitID = ID;
        }
        /// <summary>
        /// 車機ID
        /// </summary>
        public TObjectUnit UnitID { get { return FUnitID; } }
    }

    /// <summary>
    /// 以電話號碼作為鍵值
    /// </summary>
    public class TConnectionSearchKey_Phone : TConnectionSearchKey
    {
        /// <summary>
        /// Starts empty, but the constructor always overwrites it, so a null argument leaves a null
        /// number.
        /// </summary>
        private string FPhoneNumber = "";
        public TConnectionSearchKey_Phone ( String Phone )
        {
            KeyType = EConnectionKeyType.PhoneNumber;
            FPhoneNumber = Phone;
        }

        public String PhoneNumber { get { return FPhoneNumber; } }
    }

    public class TConnectionSearchKey_ComPort : TConnectionSearchKey
    {
        private int FComPort = 0;
        public TConnectionSearchKey_ComPort(int FComPort)
        {
            KeyType = EConnectionKeyType.ComPort;
            // The parameter shares the field's name, so this. is what assigns the field rather
            // than assigning the parameter to itself.
            this.FComPort = FComPort;
        }
        public int ComPort { get { return FComPort; } }
    }
}
