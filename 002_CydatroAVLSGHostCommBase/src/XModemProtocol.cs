/*
 * Sender side of XModem with 1024-byte blocks and a one-byte checksum. DataReceived maps a single
 * control byte from the receiver to a status: NAK means start, ACK means a block was accepted, and
 * CAN means stop. MakePackage builds either a 1028-byte STX block or a lone EOT byte. The class
 * holds no state, so the caller tracks block numbers and decides when to send EOT.
 */
using System;

namespace Cydatro.AVLS.GHost.CommBase
{
    public class TParserResult
    {
        private EXModemStatus FXModemStatus;
        private Object Fvalue;

        public EXModemStatus XModemStatus
        {
            get { return FXModemStatus; }
        }

        public Object value
        {
            get { return Fvalue; }
        }
        public TParserResult(EXModemStatus XModemStatus, Object value)
        {
            FXModemStatus = XModemStatus;
            Fvalue = value;
        }
    }

    public class TXModemProtocol
    {
        public TXModemProtocol()
        {
        }
        public TParserResult DataReceived(byte[] Receive)
        {
            // Input that is not exactly one byte long, or an unknown control byte, gives the
            // status none.
            if (Receive.Length == 1)
            {
                switch ((ECtrl)Receive[0])
                {
                    case ECtrl.NAK:
                        return new TParserResult(EXModemStatus.StartSending, null);
                    case ECtrl.ACK:
                        return new TParserResult(EXModemStatus.PackageReceive, null);
                    case ECtrl.CAN:
                        return new TParserResult(EXModemStatus.StopTransfer, null);
                    default:
                        return new TParserResult(EXModemStatus.none, null);
                }
            }
            return new TParserResult(EXModemStatus.none, null);
        }

        /// <summary>
        /// Block layout: STX, the block number, its ones' complement, 1024 data bytes, then the
        /// checksum at index 1027.
        /// </summary>
        public Byte[] MakePackage(byte[] data, int PackageCount, bool IsLastPackage)
        {
            if (IsLastPackage)
            {
                // When IsLastPackage is true, data and PackageCount are ignored.
                return new Byte[] { (Byte)ECtrl.EOT };
            }
            else
            {
                Byte[] Result = new Byte[1028];

                Result[0] = (Byte)ECtrl.STX;
                // Only the low byte of the count is kept, so 256 goes out as 0 and 257 as 1. For
                // count 5, byte 1 is 0x05 and byte 2 is 0xFA.
                Result[1] = (Byte)PackageCount;
                Result[2] = (Byte)~Result[1];

                for (int I = 0; I < 1024; I++)
                {
                    // Data past 1024 bytes is cut off; shorter data is padded with CTRLZ up to
                    // 1024.
                    if (I < data.Length)
                        Result[I + 3] = data[I];
                    else
                        Result[I + 3] = (Byte)ECtrl.CTRLZ;
                }

                // The checksum covers the 1024 bytes sent, SUB padding included.
                Byte[] Block = new Byte[1024];
                Array.Copy(Result, 3, Block, 0, 1024);
                Result[1027] = GetCheckSum(Block);

                return Result;
            }
        }

        /// <summary>
        /// Plain byte sum modulo 256, e.g. 200 + 100 = 300, which wraps to 44. The unchecked block
        /// keeps that wrap from throwing even in a checked build.
        /// </summary>
        private Byte GetCheckSum(byte[] data)
        {
            Byte Sum = 0;
            unchecked
            {
                foreach (Byte B in data)
                    Sum += B;
            }

            return Sum;
        }
    }
}
