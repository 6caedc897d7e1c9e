/*
 * Reads and writes a 24-byte header (command, payload length, session handle, status, an 8-byte
 * context and options) followed by Length bytes of payload. Write puts eight zero bytes in place
 * of a null context and nothing for null data.
 */
using Melvirex.DevCom.Network;
using Melvirex.DevCom.Packet.Constant;
using System;
using System.Collections.Generic;

namespace Melvirex.DevCom.Packet
{
    public class Encapsulation : BinaryEntity
    {
        internal PacketCommand Command { get; set; }
        internal uint SessionHandle { get; set; }
        internal StatusCode Status { get; set; }
        internal IEnumerable<byte> Context { get; set; }
        internal uint Options { get; set; }
        internal Action<Encapsulation> ResponseAction { get; set; } = null;

        internal override void Read(BinaryStream stream)
        {
            Command = (PacketCommand) stream.UShort();
            Length = stream.UShort();
            SessionHandle = stream.UInt();
            Status = (StatusCode) stream.UInt();
            Context = stream.Bytes(8);
            Options = stream.UInt();
            Data = stream.Bytes(Length);
        }

        internal override void Write(BinaryStream stream)
        {
            // Length is written as stored, so Data must be set, which updates it, before writing.
            stream.UShort((ushort) Command).UShort(Length).UInt(SessionHandle).UInt((uint) Status)
                .Bytes(Context ?? new byte[8]).UInt(Options).Bytes(Data ?? new byte[0]);
        }
    }
}
