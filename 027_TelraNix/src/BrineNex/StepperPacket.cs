/*
 * Represents one stepper serial packet: a preamble byte, six header bytes, a data block and a
 * one-byte checksum. A packet is built either field by field or by parsing a received byte array.
 * GetBytes turns it back into wire form with GetChecksum appended.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using AlveZa;

namespace TelraNix.BrineNex
{
    public class StepperPacket
    {
        public DateTime TimeStamp { get; set; }

        public readonly byte FLAG_Continuation = 0x20;
        public readonly byte FLAG_Acknowledge_Request = 0x40;
        public readonly byte FLAG_Acknowledge = 0x80;
        public const byte Preamble = 0x1C;
        private byte Destination;
        private byte Source;
        private byte PayloadLength;
        private byte Flags;
        private byte Object;
        private byte Command;
        private byte[] Data;

        public StepperPacket(
            byte destination,
            byte source,
            byte payloadLength,
            byte flags,
            byte objectId,
            byte command,
            byte[] data
        )
        {
            Destination = destination;
            Source = source;
            PayloadLength = payloadLength;
            Flags = flags;
            Object = objectId;
            Command = command;
            Data = data;
            TimeStamp = DateTime.Now;
        }

        /// <summary>
        /// Parses a header plus data without the checksum byte; index 0 is ignored. An array
        /// shorter than MinimumPacketSize is only logged, leaving every field zero and Data null,
        /// so IsAcknowledge is false and GetBytes, GetChecksum and ToString throw.
        /// </summary>
        public StepperPacket(byte[] data)
        {
            if (data == null || data.Length < PacketTransport.MinimumPacketSize)
            {
                Log.GetInstance().AddLogItem("Stepper", LogItem.BeltadorEvents.DGSNotConnected,
                    "Data was invalid", $"Data: {data}", LogLevel.Screen);
                Console.WriteLine(@"Invalid data was processed, aborting!");
                return;
            }
            Destination = data[1];
            Source = data[2];
            PayloadLength = data[3];
            Flags = data[4];
            Object = data[5];
            Command = data[6];
            // Data size is the length byte minus the object and command bytes: PayloadLength 3
            // gives one data byte. The input must therefore be exactly 7 + PayloadLength - 2
            // bytes, which matches what Exchange reads. Longer input overruns Data, and a length
            // below 2 throws.
            Data = new byte[PayloadLength - 2];
            int counter = 0;
            for (int i = 7; i < data.Length; i++)
            {
                Data[counter] = data[i];
                counter++;
            }

            TimeStamp = DateTime.Now;
        }

        public bool IsAcknowledge()
        {
            // Exact match only: a flags byte of 0x80 with any other bit set is not an acknowledge.
            return Flags == FLAG_Acknowledge;
        }

        public byte GetChecksum()
        {
            // Sum of every byte, wrapping mod 256. For the bytes 1C 01 06 03 40 07 09 01 the sum
            // is 119, giving 0x77.
            return (byte) (Preamble + Destination + Source + PayloadLength + Flags + Object + Command + Data.Sum(x=>x));
        }

        public byte[] GetBytes()
        {
            List<byte> packet = new List<byte>(new byte[]{
                Preamble, Destination, Source,
                PayloadLength, Flags, Object,
                Command,
            });
            packet.AddRange(Data);
            packet.Add(GetChecksum());
            return packet.ToArray();
        }

        public override string ToString()
        {
            return
                $"Destination = {Destination:X};\r\nSource = {Source:X};\r\nPayloadLength = {PayloadLength:X};\r\nFlags = {Flags:X};\r\nObject = {Object:X};\r\nCommand = {Command:X};\r\nData = {string.Join(",", Data.Select(x => x.ToString("X")).ToArray())}; \r\nCheckSum = {GetChecksum():X}";
        }

        public StepperPacket SetDataElement(int position, byte element)
        {
            // Changes the packet in place and returns it for chaining, so a packet held in a
            // static field is changed for every later user.
            Data[position] = element;
            return this;
        }
        /// <summary>
        /// Throws on an empty Data array, since the index becomes -1.
        /// </summary>
        public StepperPacket SetLastDataElement(byte element) => SetDataElement(Data.Length - 1,element);

        /// <summary>
        /// PayloadLength is set to the new data count plus the object and command bytes. The byte
        /// cast wraps once that count passes 255.
        /// </summary>
        public StepperPacket AppendData(byte[] element)
        {
            Data = Data.Concat(element).ToArray();
            PayloadLength = (byte)(Data.Length + 2);
            return this;
        }
    }
}
