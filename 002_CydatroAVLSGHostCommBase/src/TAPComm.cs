/*
 * Routes decoded messages to registered callbacks by their (ID, SubID) pair. TCallBackInfo pairs a
 * delegate with that key. TAPComm keeps the list, and registering an existing key replaces its
 * entry, so each pair maps to at most one callback. The server and client subclasses cast the
 * incoming TDataStruct to TDataStruct_S1, look up its FID and FSubID, and call the match with the
 * payload. The client passes a null connection, and a message with no matching key is dropped
 * silently.
 */
using System;
using System.Collections.Generic;
using Cydatro.AVLS.GHost.Connection;

namespace Cydatro.AVLS.GHost.CommBase
{
    public class TCallBackInfo
    {
        private UInt16 FID;
        private UInt16 FSubID;
        private DCallBack FCallBack;

        public TCallBackInfo(DCallBack CallBack, UInt16 ID, UInt16 SubID)
        {
            FCallBack = CallBack;
            FID = ID;
            FSubID = SubID;
        }

        public UInt16 ID
        {
            get { return FID; }
        }

        public UInt16 SubID
        {
            get { return FSubID; }
        }

        public DCallBack CallBack
        {
            get { return FCallBack; }
        }
    }

    public abstract class TAPComm
    {
        protected int FIndex = 0;
        public int Index
        {
            get { return FIndex; }
            set { FIndex = value; }
        }
        protected List<TCallBackInfo> FCallBackInfoBase = new List<TCallBackInfo>();

        /// <summary>
        /// Registering (1,2) twice leaves one entry at the first entry's position, holding the
        /// newer delegate.
        /// </summary>
        public void RegistCallBack(TCallBackInfo CallBackInfo)
        {
            int TempIndex = SearchCallBackInfo(CallBackInfo.ID, CallBackInfo.SubID);
            if (TempIndex == -1)
                FCallBackInfoBase.Add(CallBackInfo);
            else
                FCallBackInfoBase[TempIndex] = CallBackInfo;
        }

        /// <summary>
        /// Linear scan that returns the first matching index, or -1. Since RegistCallBack never
        /// adds a duplicate key, the first match is the only one.
        /// </summary>
        protected int SearchCallBackInfo(UInt16 ID, UInt16 SubID)
        {
            for (int I = 0; I < FCallBackInfoBase.Count; I++)
            {
                if (FCallBackInfoBase[I].ID == ID && FCallBackInfoBase[I].SubID == SubID)
                    return I;
            }
            return -1;
        }
    }

    public class TAPComm_Server : TAPComm
    {
        public void OnReceiveMsg_Server(TDataStruct data, TConnection Connection)
        {           
            // A TDataStruct of any other type makes this cast throw InvalidCastException before
            // any lookup.
            TDataStruct_S1 SourceData = (TDataStruct_S1)data;          
            int index = SearchCallBackInfo(SourceData.FID, SourceData.FSubID);
            if (index >= 0)
                FCallBackInfoBase[index].CallBack(this, SourceData.FSourceData.Data, Connection);
        }
    }

    public class TAPComm_Client : TAPComm
    {
        public void OnReceiveMsg_Client(TDataStruct data)
        {
            TDataStruct_S1 SourceData = (TDataStruct_S1)data;
            int index = SearchCallBackInfo(SourceData.FID, SourceData.FSubID);
            // A message with no registered key is ignored, and the client callback always gets
            // null as its connection.
            if (index >= 0)
                FCallBackInfoBase[index].CallBack(this, SourceData.FSourceData.Data,null);
        }
    }
}
