/*
 * Builds a sync message from raw bytes that start with 0xFA 0xF8 and exposes its sync ID and unit
 * ID. MakeSynch is the only way to create one; it returns null unless the message info is present,
 * the prefix matches and the decoded unit ID is nonzero.
 */
namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
    using Cydatro.AVLS.GHost.Utility.ByteStr;

    public class TU1EPA_Synch : TBaseMsg
    {

        private ushort FSyncID;

        private uint FUnitID;

        private byte[] FData;

        public static TU1EPA_Synch MakeSynch(TU1EPA_MsgInfo msginfo, byte[] data)
        {
            if (msginfo != null)
                if (data.Length>=2)
                    if (data[0] == 0xFA && data[1] == 0xF8)
                    {
                        TU1EPA_Synch Synch = new TU1EPA_Synch(msginfo, data);
                        if(Synch.UnitID!=0)
                            return Synch;
                    }
            return null;
        }

        private TU1EPA_Synch(TU1EPA_MsgInfo msginfo, byte[] data)
        {
            FSyncID = 0;
            FUnitID = 0;
            MsgInfo = msginfo;
            FData = data;
            
            // The by-ref reads consume the array in sequence: the first drops the two-byte prefix,
            // then SyncID and UnitID follow. FData was stored before these reads.
            TByteArray.UInt16Convert(ref data);
            FSyncID = TByteArray.UInt16Convert(ref data);
            FUnitID = TByteArray.UInt32Convert(ref data);
        }

        public override string DataToString()
        {
            return TByteArray.ConverBytesToHex(FData);
        }

        #region Property: data

        public byte[] data
        {
            get { return FData; }
        }

        #endregion

        #region Property: SyncID

        public ushort SyncID
        {
            get { return FSyncID; }
        }
        #endregion

        #region Property: ModemID

        public ulong UnitID
        {
            get { return FUnitID; }
        }
        #endregion
    }
}
