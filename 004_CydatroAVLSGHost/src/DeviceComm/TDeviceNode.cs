/*
 * Describes where a device message came from, so the host can match later traffic to the same
 * device. The abstract node carries the device type, the node kind, a unit ID and a transaction
 * ID. Three subclasses add the identifying detail for GPRS, SMS and console links. Static
 * factories build each kind from raw strings and parse the address and port text as they go. Each
 * subclass overrides Compare, which task lookups use to decide whether two nodes stand for the
 * same device: it first requires the same NodeType and then compares a key specific to that kind
 * of node.
 */
using System;
using Cydatro.AVLS.GHost.Utility.Common;

namespace Cydatro.AVLS.GHost.DeviceComm
{
    /// <summary>
    /// 设备消息探测，通过该探针可以获知设备类型，并获知设备的唯一标识，以GPRS来说，唯一标示就是IP + Port
    /// 而SMS来说，唯一的标识就是卡的号码
    /// </summary>
    public abstract class TDeviceNode
    {
        /// <summary>
        /// Set by each subclass constructor that receives a unit ID; the GPRS Compare matches on
        /// this value, while the SMS and console Compare ignore it.
        /// </summary>
        protected TObjectUnit FUnitID;
        /// <summary>
        /// The GPRS constructor without a transaction ID fills in a TObjectUnit built from 0; the
        /// shorter SMS and console constructors leave this field at its default.
        /// </summary>
        protected TObjectUnit FTransactionID;
        protected ENodeType FNodeType;
        protected EDeviceType FDeviceType;
        /// <summary>
        /// 获知节点的类型。
        /// </summary>
        public ENodeType NodeType { get { return FNodeType; } }
        /// <summary>
        /// 获知设备类型
        /// </summary>
        public EDeviceType DeviceType { get { return FDeviceType; } }
        /// <summary>
        /// 获取设备的唯一标识
        /// </summary>
        public TObjectUnit UnitID { get { return FUnitID; } }
        /// <summary>
        /// 获取一个事务唯一标识符，通过该标识符将追踪并解析一个
        /// 完整的通讯过程，适用于GPRS模式下。短讯的Transaction ID 设置为null
        /// </summary>
        public TObjectUnit TransactionID { get { return FTransactionID; } }


        /// <summary>
        /// IPAddress.Parse and int.Parse throw if IP or Port is null or not valid text, before any
        /// node is returned; for example Port "8080" becomes 8080, while "80a" throws
        /// FormatException.
        /// </summary>
        public static TDeviceNode GetDeviceNode_GPRS(EDeviceType DeviceType, string IP, string Port ,object UnitID)
        {
            return new TDeviceNode_GPRS(new TObjectUnit(UnitID),DeviceType) { IP = System.Net.IPAddress.Parse(IP), Port = int.Parse(Port) };
        }

        public static TDeviceNode GetDeviceNode_GPRS(EDeviceType DeviceType, string IP, string Port)
        {
            // Supplies the string "0" as the unit ID when the caller has none.
            return GetDeviceNode_GPRS(DeviceType, IP, Port, "0");
        }

        /// <summary>
        /// The node keeps the phone number exactly as given and assigns no unit or transaction ID;
        /// Compare later matches on the number alone.
        /// </summary>
        public static TDeviceNode GetDeviceNode_SMS(EDeviceType DeviceType, String PhoneNumber)
        {
            TDeviceNode_SMS node = new TDeviceNode_SMS(PhoneNumber, DeviceType);
            return node;
        }
        public static TDeviceNode GetDeviceNode_Console(EDeviceType DeviceType, String Port)
        {
            // int.Parse throws if Port is null or not numeric text, so a console node built here
            // always carries a parsed integer port.
            TDeviceNode_Console node = new TDeviceNode_Console(int.Parse(Port), DeviceType);
            return node;
        }
        /// <summary>
        /// Implementations return true only when node has the same NodeType and the same
        /// kind-specific key; task lookups rely on this to find the task that belongs to a device.
        /// </summary>
        public abstract bool Compare(TDeviceNode node);

    }

    /// <summary>
    /// GPRS设备搜索节点
    /// </summary>
    public class TDeviceNode_GPRS : TDeviceNode
    {
        /// <summary>
        /// Set through the property after construction, as the factory's object initializer does;
        /// Compare reads neither this field nor FPort.
        /// </summary>
        private System.Net.IPAddress FIP;
        private int FPort;

        public  TDeviceNode_GPRS(TObjectUnit UnitID, EDeviceType DeviceType)
        {
            FUnitID = UnitID;
            // The transaction ID starts as a TObjectUnit of 0 when the caller supplies none.
            FTransactionID = new TObjectUnit(0);
            this.FNodeType = ENodeType.gprs;
            this.FDeviceType = DeviceType;
        }
        public TDeviceNode_GPRS(TObjectUnit TransactionID, TObjectUnit UnitID, EDeviceType DeviceType)
        {
            FUnitID = UnitID;
            FTransactionID = TransactionID;
            this.FNodeType = ENodeType.gprs;
            this.FDeviceType = DeviceType;
        }

        /// <summary>
        /// Matches two GPRS nodes by unit ID only, so IP and Port play no part. For example, unit
        /// IDs Int32 42 and Int32 42 give true, while Int32 42 against Int64 42 gives false because
        /// their type codes differ.
        /// </summary>
        public override bool Compare(TDeviceNode node)
        {
            if (node.NodeType == this.NodeType)
            {
                // The cast relies on the equal NodeType just checked meaning that node is also a
                // TDeviceNode_GPRS. The type codes must match so that both Base values can be cast
                // to the same type below.
                if (((TDeviceNode_GPRS)node).UnitID.GetTypeCode() == this.FUnitID.GetTypeCode())
                {
                    // Each case casts both Base values to the type that the code names and
                    // compares them; a type code outside these seven, such as Double, falls
                    // through to return false even when the values are equal.
                    switch (this.FUnitID.GetTypeCode())
                    {
                        case TypeCode.Int16:
                            {
                                Int16 a = (Int16)this.FUnitID.Base;
                                Int16 b = (Int16)((TDeviceNode_GPRS)node).UnitID.Base;
                                if (a == b)
                                {
                                    return true;
                                }
                            } break;
                        case TypeCode.Int32:
                            {
                                Int32 a = (Int32)this.FUnitID.Base;
                                Int32 b = (Int32)((TDeviceNode_GPRS)node).UnitID.Base;
                                if (a == b)
                                {
                                    return true;
                                }
                            } break;
                        case TypeCode.Int64:
                            {
                                Int64 a = (Int64)this.FUnitID.Base;
                                Int64 b = (Int64)((TDeviceNode_GPRS)node).UnitID.Base;
                                if (a == b)
                                {
                                    return true;
                                }
                            } break;
                        case TypeCode.UInt16:
                            {
                                UInt16 a = (UInt16)this.FUnitID.Base;
                                UInt16 b = (UInt16)((TDeviceNode_GPRS)node).UnitID.Base;
                                if (a == b)
                                {
                                    return true;
                                }
                            } break;
                        case TypeCode.UInt32:
                            {
                                UInt32 a = (UInt32)this.FUnitID.Base;
                                UInt32 b = (UInt32)((TDeviceNode_GPRS)node).UnitID.Base;
                                if (a == b)
                                {
                                    return true;
                                }
                            } break;
                        case TypeCode.UInt64:
                            {
                                UInt64 a = (UInt64)this.FUnitID.Base;
                                UInt64 b = (UInt64)((TDeviceNode_GPRS)node).UnitID.Base;
                                if (a == b)
                                {
                                    return true;
                                }
                            } break;
                        // String == compares contents ordinally, not references, so two separately
                        // built "0" strings match.
                        case TypeCode.String:
                            {
                                String a = (String)this.FUnitID.Base;
                                String b = (String)((TDeviceNode_GPRS)node).UnitID.Base;
                                if (a == b)
                                {
                                    return true;
                                }
                            } break;
                    }
                    // Reached when the values differ or the type code is not one of the handled
                    // cases.
                    return false;
                }
                
            }
            // Reached when the other node is not GPRS or its unit ID reports a different type
            // code.
            return false;
        }

        /// <summary>
        /// 对于GPRS节点来说，IP地址是节点的唯一标识之一
        /// </summary>
        public System.Net.IPAddress IP 
        {
            get { return FIP; }
            set { FIP = value; }
        }

        /// <summary>
        /// 对于GPRS节点来说，Port地址是节点的唯一标识之一
        /// </summary>
        public int Port
        {
            get { return FPort; }
            set { FPort = value; }
        }

    }

    /// <summary>
    /// SMS设备搜索节点
    /// </summary>
    public class TDeviceNode_SMS : TDeviceNode
    {
        /// <summary>
        /// Starts as an empty string, but both constructors overwrite it with the caller's value,
        /// which may be null.
        /// </summary>
        private String FPhoneNumber = "";

        public TDeviceNode_SMS(String Phone, EDeviceType DeviceType)
        {
            FNodeType = ENodeType.sms;
            FPhoneNumber = Phone;
            FDeviceType = DeviceType;
        }
        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="TransactionID">用于追踪网络传输的事务ID</param>
        /// <param name="UnitID">本次事务关联的单元ID</param>
        /// <param name="Phone">Sim卡号码</param>
        public TDeviceNode_SMS(TObjectUnit TransactionID, TObjectUnit UnitID, String Phone, EDeviceType DeviceType)
        {
            FNodeType = ENodeType.sms;
            FPhoneNumber = Phone;
            FDeviceType = DeviceType;
            this.FTransactionID = TransactionID;
            this.FUnitID = UnitID;
        }

        /// <summary>
        /// Matches SMS nodes by phone number only, using ordinal string equality; unit and
        /// transaction IDs are ignored, and two null numbers also match.
        /// </summary>
        public override bool Compare(TDeviceNode node)
        {
            if (node.NodeType == this.NodeType)
            {
               if( ((TDeviceNode_SMS)node).PhoneNumber == this.FPhoneNumber )
               {
                   return true;
               }
            }
            return false;
        }

        public String PhoneNumber
        {
            get { return FPhoneNumber; }
        }

    }

    /// <summary>
    /// Console设备搜索节点
    /// </summary>
    public class TDeviceNode_Console : TDeviceNode
    {
        /// <summary>
        /// Console nodes are identified by port number alone.
        /// </summary>
        private int FPort = 0;

        public TDeviceNode_Console(int Port, EDeviceType DeviceType)
        {
            FPort = Port;                  
            FNodeType = ENodeType.console;
            FDeviceType = DeviceType;
        }
        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="TransactionID">用于追踪网络传输的事务ID</param>
        /// <param name="UnitID">本次事务关联的单元ID</param>
        /// <param name="Port">端口号</param>
        public TDeviceNode_Console(TObjectUnit TransactionID, TObjectUnit UnitID,int Port, EDeviceType DeviceType)
        {
            FPort = Port;
            FNodeType = ENodeType.console;
            FDeviceType = DeviceType;
            this.FTransactionID = TransactionID;
            this.FUnitID = UnitID;
        }

        /// <summary>
        /// The cast relies on equal NodeType meaning that node is also a TDeviceNode_Console; for
        /// example, ports 5000 and 5000 match whatever the unit or transaction IDs are.
        /// </summary>
        public override bool Compare(TDeviceNode node)
        {
            if (node.NodeType == this.NodeType)
            {
                if (((TDeviceNode_Console)node).Port == this.FPort)
                {
                    return true;
                }
            }
            return false;
        }

        public int Port
        {
            get { return FPort; }
        }
    }
}
