/*
 * Converts a gateway CAN FD frame between its byte layout and a set of fields. The byte-array
 * constructor parses a 28-byte header plus DLC data bytes, and GetBytes writes the same layout
 * back. GetBytes_NMEAFastPacket splits the data into a run of frames that each carry 8 data bytes.
 * Length, message type, flags and CAN ID are big-endian on the wire. Tag and the two timestamp
 * words are copied in host byte order in both directions, so parsing and then calling GetBytes
 * gives back the same bytes for those fields.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace TelraNix.RP1210_DPA_5

{
    public class PCAN_GATEWAY_CAN_FD_FRAME
    {
        private ushort _Length;
        private ushort _MessageType;
        private ulong _Tag;
        private uint _TimeStampLow;
        private uint _TimeStampHigh;
        private byte _Channel;
        private byte _DLC;
        private ushort _Flags;
        private UInt32 _CANID;
        private byte[] _CANDATA;
        public ushort Length { get => _Length; set => _Length = value; }
        public ushort MessageType { get => _MessageType; set => _MessageType = value; }
        public ulong Tag { get => _Tag; set => _Tag = value; }
        public uint TimeStampLow { get => _TimeStampLow; set => _TimeStampLow = value; }
        public uint TimeStampHigh { get => _TimeStampHigh; set => _TimeStampHigh = value; }
        public byte Channel { get => _Channel; set => _Channel = value; }
        public byte DLC { get => _DLC; set => _DLC = value; }
        public ushort Flags { get => _Flags; set => _Flags = value; }
        public UInt32 CANID { get => _CANID; set => _CANID = value; }
        public byte[] CANDATA { get => _CANDATA; set => _CANDATA = value; }

        public PCAN_GATEWAY_CAN_FD_FRAME()
        {
           
        }
        public PCAN_GATEWAY_CAN_FD_FRAME(byte[] packet)
        {
            // A packet of 28 bytes or fewer leaves every field at its default and CANDATA null, so
            // GetBytes would then throw on the null CANDATA.
            if (packet.Count() > 28)
            {
                // Length, message type, flags and CAN ID arrive most significant byte first, so
                // they are reversed before BitConverter reads them on a little-endian host.
                byte[] lengthBytes = new byte[2];
                Array.Copy(packet, 0, lengthBytes, 0, 2);
                Array.Reverse(lengthBytes);
                Length = BitConverter.ToUInt16(lengthBytes, 0);
                // This is the same big-endian read as the length, done with shifts instead of a
                // reversed copy: bytes 0x00, 0x80 give 0x0080.
                MessageType = (ushort)((packet[2] << 8) | packet[3]);
                Tag = BitConverter.ToUInt64(packet, 4);
                TimeStampLow = BitConverter.ToUInt32(packet, 12);
                TimeStampHigh = BitConverter.ToUInt32(packet, 16);
                Channel = packet[20];
                DLC = packet[21];
                byte[] flagsBytes = new byte[2];
                Array.Copy(packet, 22, flagsBytes, 0, 2);
                Array.Reverse(flagsBytes);
                Flags = BitConverter.ToUInt16(flagsBytes, 0);
                byte[] canIdBytes = new byte[4];
                Array.Copy(packet, 24, canIdBytes, 0, 4);
                Array.Reverse(canIdBytes);
                CANID = BitConverter.ToUInt32(canIdBytes, 0);
                // DLC is used directly as the data byte count, so a packet shorter than 28 + DLC
                // bytes makes Array.Copy throw.
                CANDATA = new byte[DLC];
                Array.Copy(packet, 28, CANDATA, 0, DLC);
            }
            

            
        }
        /// <summary>
        /// Fields are written in the order of the constructor's offsets. Each big-endian field is
        /// reversed after BitConverter.GetBytes, just as the constructor reversed it before
        /// reading.
        /// </summary>
        public byte[] GetBytes()
        {
            List<byte> outarray = new List<byte>();
            byte[] TempLength = BitConverter.GetBytes(Length);
            Array.Reverse(TempLength);
            byte[] TempMessageType = BitConverter.GetBytes(MessageType);
            Array.Reverse(TempMessageType);
            byte[] TempTag = BitConverter.GetBytes(Tag);
            byte[] TempTimeStampLow = BitConverter.GetBytes(TimeStampLow);
            byte[] TempTimeStampHigh = BitConverter.GetBytes(TimeStampHigh);
            // Channel and DLC are widened to short and only the first byte is kept. On a
            // little-endian host that byte is the value itself, so each field takes one byte.
            byte[] TempChannel = BitConverter.GetBytes((short)Channel);
            byte[] TempDLC = BitConverter.GetBytes((short)DLC);
            byte[] TempFlags = BitConverter.GetBytes(Flags);
            Array.Reverse(TempFlags);
            byte[] TempCANID = BitConverter.GetBytes(CANID);
            Array.Reverse(TempCANID);
            outarray.AddRange(TempLength);
            outarray.AddRange(TempMessageType);
            outarray.AddRange(TempTag);
            outarray.AddRange(TempTimeStampLow);
            outarray.AddRange(TempTimeStampHigh);
            outarray.Add(TempChannel[0]);
            outarray.Add(TempDLC[0]);
            outarray.AddRange(TempFlags);
            outarray.AddRange(TempCANID);
            // The data is appended whole, so the output size follows CANDATA.Length rather than
            // DLC. Length is written as stored and is not recomputed.
            outarray.AddRange(CANDATA);
            return outarray.ToArray();
        }

        /// <summary>
        /// Each frame has the 28-byte header with Length fixed at 36 and DLC at 8, then a sequence
        /// byte and seven more bytes. The first frame carries the total DLC and 6 data bytes, and
        /// later frames carry 7 data bytes. With DLC 20, the frames cover data 0–5, 6–12 and 13–19,
        /// giving three frames. With DLC 0 the list comes back empty.
        /// </summary>
        public List<byte[]> GetBytes_NMEAFastPacket(byte sequenceid)
        {  
            int i = 0;
            List<byte[]> returns = new List<byte[]>();
            byte sequence = sequenceid;
            // The loop is bounded by DLC rather than CANDATA.Length, and positions past the end of
            // CANDATA are padded with 0xFF.
            while(i < this.DLC)
            { 
                List<byte> outarray = new List<byte>();
                // 36 is the 28-byte header plus 8 bytes: the sequence byte and seven bytes of
                // count or data.
                byte[] TempLength = BitConverter.GetBytes((short)36);
                Array.Reverse(TempLength);
                byte[] TempMessageType = BitConverter.GetBytes(MessageType);
                Array.Reverse(TempMessageType);
                byte[] TempTag = BitConverter.GetBytes(Tag);
                byte[] TempTimeStampLow = BitConverter.GetBytes(TimeStampLow);
                byte[] TempTimeStampHigh = BitConverter.GetBytes(TimeStampHigh);
                byte[] TempChannel = BitConverter.GetBytes((short)Channel);
                byte[] TempDLC = BitConverter.GetBytes((short)8);
                byte[] TempFlags = BitConverter.GetBytes(Flags);
                Array.Reverse(TempFlags);
                byte[] TempCANID = BitConverter.GetBytes(CANID);
                Array.Reverse(TempCANID);
                outarray.AddRange(TempLength);
                outarray.AddRange(TempMessageType);
                outarray.AddRange(TempTag);
                outarray.AddRange(TempTimeStampLow);
                outarray.AddRange(TempTimeStampHigh);
                outarray.Add(TempChannel[0]);
                outarray.Add(TempDLC[0]);
                outarray.AddRange(TempFlags);
                outarray.AddRange(TempCANID);
                outarray.Add(sequence);
                int j = 7;
                if (i == 0)
                {
                    outarray.Add(DLC);
                    j = 6;
                }
                for (int CAN_Byte = 0; CAN_Byte < j; CAN_Byte++)
                {
                    if (this.CANDATA.Length > i + CAN_Byte)
                    {
                        outarray.Add(CANDATA[i + CAN_Byte]);
                    }
                    else
                    {
                        outarray.Add((byte)0xFF);
                    }
                }
                i = i + j;
                returns.Add(outarray.ToArray());
                // The whole sequence byte goes up by one per frame, starting from sequenceid.
                sequence++;
            }
            return returns;
        }




    }
}
