/*
 * Checks the Melvirex codec by comparing built packets with expected hex and by reading hand-made
 * bytes back. Hex and Bytes convert between byte sequences and uppercase hex strings. One test
 * plays the controller on a loopback listener: it reads the session registration and sends its
 * reply, then reads the read request and sends a read reply. Meanwhile the DeviceConnection under
 * test connects, exchanges the packet and decodes the result. The other tests cover multi-service
 * packing and splitting, sign handling, instance browsing, tag paths, change events and segment
 * round trips.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading.Tasks;
using Melvirex.DevCom.Builders;
using Melvirex.DevCom.Data;
using Melvirex.DevCom.Network;
using Melvirex.DevCom.Packet;
using Melvirex.DevCom.Packet.Constant;
using Melvirex.DevCom.Packet.Instance;
using Melvirex.DevCom.Packet.Message.Segment;
using Xunit;

namespace MelvirexDevCom.Tests
{
    public class CodecTests
    {
        /// <summary>
        /// Strips the dashes BitConverter puts between bytes, giving uppercase pairs with no
        /// separators.
        /// </summary>
        private static string Hex(System.Collections.Generic.IEnumerable<byte> bytes) => BitConverter.ToString(bytes.ToArray()).Replace("-", "");
        /// <summary>
        /// Expects an even-length string; integer division drops an odd last character.
        /// </summary>
        private static byte[] Bytes(string hex) => Enumerable.Range(0, hex.Length / 2).Select(i => Convert.ToByte(hex.Substring(i * 2, 2), 16)).ToArray();

        [Fact]
        public void TagControllerRefusesWithoutLicence()
        {
            // With no licence in place, the constructor throws LicenseException.
            Assert.Throws<LicenseException>(() => new TagController(new DeviceConnection()));
        }

        [Fact]
        public void ReadTagGoesOutAsUnconnectedSendInSendRRData()
        {
            // The whole packet is compared byte for byte, so any change in field order or length
            // fails the test.
            var packet = EncapsulationBuilder.BuildUnconnectedSendRequest(MessageBuilder.BuildReadTag(new Tag("Program:P.Arr[300]"), 1), 1000);
            Assert.Equal("6F003800" + "00000000" + "00000000" + "0000000000000000" + "00000000" // encapsulation header
                         + "00000000" + "0000" + "0200" + "00000000" + "B2002800"                 // interface, timeout, CPF items
                         + "5202" + "20062401" + "02FA" + "1A00"                                   // unconnected send, 250 x 4 ms
                         + "4C0B" + "9109" + "50726F6772616D3A50" + "00" + "9103" + "417272" + "00" + "29002C01" + "0100" // read Program:P.Arr[300]
                         + "01000100", Hex(packet.Write()));                                       // route: port 1, slot 0
        }

        [Fact]
        public void ConnectionRegistersSessionAndExchangesReply()
        {
            var listener = new TcpListener(IPAddress.Loopback, DeviceConnection.Port);
            listener.Start();
            var plc = Task.Run(() =>
            {
                using (var client = listener.AcceptTcpClient())
                {
                    var stream = new BinaryStream(client.GetStream());
                    var request = new Encapsulation();
                    request.Read(stream);
                    stream.Bytes(Bytes("650004004433221100000000" + "0000000000000000" + "00000000" + "01000000"));
                    request.Read(stream);
                    // Echoes the handle the second request carried, so the reply matches the
                    // session the client took from the registration reply.
                    stream.Bytes(Bytes("6F001A00" + Hex(BitConverter.GetBytes(request.SessionHandle)) + "00000000" + "0000000000000000" + "00000000"
                                       + "00000000" + "0000" + "0200" + "00000000" + "B2000A00" + "CC000000" + "C4002A000000"));
                }
            });
            var connection = new DeviceConnection {Address = "127.0.0.1"};
            try
            {
                Assert.True(connection.Connect(5));
                var reply = new SendData();
                reply.Read(connection.ExchangePacket(EncapsulationBuilder.BuildUnconnectedSendRequest(MessageBuilder.BuildReadTag(new Tag("A"), 1), 1000)));
                var router = MessageBuilder.BuildFromResponse(reply);
                Assert.Equal(0x11223344u, reply.SessionHandle);
                Assert.Equal(MessageService.CipReadDataReply, router.Service);
                Assert.Equal(StatusCode.Success, router.Status);
                // Skip(2) drops the first two bytes of the reply data before converting them as
                // Int.
                Assert.Equal(42, TagUtilities.Convert(DataType.Int, router.Data.Skip(2)));
            }
            finally
            {
                // Waits up to 5 s for the controller task before the listener stops.
                plc.Wait(5000);
                listener.Stop();
            }
        }

        [Fact]
        public void MultiReadPacksRequestsBehindOffsets()
        {
            // Two short reads fit one message, so exactly one request comes back.
            var router = MultiServiceBuilder.BuildMultiReadTagServices(new[] {new Tag("A"), new Tag("B")}).Single();
            Assert.Equal("0A02" + "20022401" + "0200" + "0600" + "0E00" + "4C02910141000100" + "4C02910142000100", Hex(router.Write()));
        }

        [Fact]
        public void MultiReadSplitsToFitOneMessage()
        {
            // Sixty long names cannot fit one message, so the builder splits them across requests.
            var tags = Enumerable.Range(0, 60).Select(i => new Tag($"Program:MainProgram.DSBrake.STREAM_{i}", DataType.Real)).ToList();
            var routers = MultiServiceBuilder.BuildMultiReadTagServices(tags).ToList();
            Assert.True(routers.Count > 1);
            Assert.All(routers, r => Assert.True(r.Write().Count() <= 504));
            // Each written request stays within 504 bytes. The leading ushort of each data block
            // counts its reads, and these counts sum to all 60.
            Assert.Equal(60, routers.Sum(r => BitConverter.ToUInt16(r.Data.ToArray(), 0)));
        }

        [Fact]
        public void SByteKeepsItsSign()
        {
            // 0xFB converts to -5, not 251, and the write data ends with that same byte.
            Assert.Equal((sbyte) -5, TagUtilities.Convert(DataType.SByte, new byte[] {0xFB}));
            var write = MessageBuilder.BuildWriteTag(new Tag("S", DataType.SByte) {Value = (sbyte) -5});
            Assert.Equal("C2000100FB", Hex(write.Data));
        }

        [Fact]
        public void BrowseAsksSymbolClassAndReadsInstances()
        {
            Assert.Equal("5509" + "9109" + "50726F6772616D3A50" + "00" + "206B" + "25000000" + "020001000200",
                Hex(InstanceBuilder.BuildGetInstance(0, "Program:P").Write()));
            var instance = new TagInstanceData();
            // The record is read from a bare stream holding only its own bytes.
            instance.Read(new BinaryStream(new MemoryStream(Bytes("0500000003005461672381"))));
            Assert.Equal("Tag", instance.Name);
            Assert.Equal(0x123, instance.TemplateId);
        }

        [Fact]
        public void TagPathGivesArrayElementAndBit()
        {
            var element = new Tag("Program:MainProgram.DSBrake.STREAM[12]");
            Assert.Equal("Program:MainProgram.DSBrake.STREAM", element.TagPath.ArrayPrefix);
            // An indexed name splits into its prefix and the index 12. With no bit suffix,
            // BitIndex is byte.MaxValue.
            Assert.Equal(12, element.TagPath.ArrayValue);
            Assert.Equal(byte.MaxValue, element.BitIndex);
            // A numeric suffix is a bit number, not an array index.
            Assert.Equal(3, new Tag("Word.3").BitIndex);
            Assert.Null(new Tag("Word.3").TagPath.ArrayValue);
        }

        [Fact]
        public void OnlyOutsideChangesAskForWriteBack()
        {
            var tag = new Tag("A", DataType.Int);
            int updates = 0, external = 0;
            tag.ValueUpdated += (t, o, n) => updates++;
            tag.ValueUpdatedExternally += (t, o, n) => external++;
            tag.SetValue(1, false);
            tag.SetValue(1, false);
            tag.Value = 2;
            // The three sets raise ValueUpdated twice and ValueUpdatedExternally once.
            Assert.Equal(2, updates);
            Assert.Equal(1, external);
        }

        [Fact]
        public void SimpleDataSegmentReadsBackItsWords()
        {
            var bytes = new DataSegment {Type = DataSegment.TypeSymbolic, SubType = SubType.Simple, Value = Bytes("01020304")}.Write().ToArray();
            // The type byte is written first, then the value.
            Assert.Equal("800201020304", Hex(bytes));
            // The trailing FF shows that Read takes exactly the segment's bytes and leaves the
            // next byte unread.
            var stream = new BinaryStream(new MemoryStream(bytes.Concat(Bytes("FF")).ToArray()));
            // The type byte goes to the constructor, and Read continues after it.
            var segment = new DataSegment(stream.Byte());
            segment.Read(stream);
            Assert.Equal("01020304", Hex(segment.Value));
            Assert.Equal(0xFF, stream.Byte());
        }

        [Fact]
        public void PortSegmentWithAnIpAddressRoundTrips()
        {
            // Port 2 to 10.0.0.10: the address length, then nine characters and a pad byte.
            var bytes = new PortSegment {ExtendedAddress = true, PortIdentifier = 2, LinkAddress = Bytes("31302E302E302E3130")}.Write().ToArray();
            Assert.Equal("1209" + "31302E302E302E3130" + "00", Hex(bytes));
            // Skips the type byte, which Read does not expect, and appends FF to check that the
            // pad byte is consumed but nothing after it.
            var stream = new BinaryStream(new MemoryStream(bytes.Skip(1).Concat(Bytes("FF")).ToArray()));
            var segment = new PortSegment {ExtendedAddress = true, PortIdentifier = 2};
            segment.Read(stream);
            Assert.Equal("31302E302E302E3130", Hex(segment.LinkAddress));
            Assert.Equal(0xFF, stream.Byte());
        }

        [Fact]
        public void SegmentReadAfterItsTypeByteKeepsTheFormat()
        {
            var bytes = LogicalSegment.Instance((ushort) 0x1234).Write().ToArray();
            // The first byte goes to the constructor and the rest to Read. Writing again must give
            // the same bytes, so the segment keeps its format.
            var segment = new LogicalSegment(bytes[0]);
            segment.Read(new BinaryStream(new MemoryStream(bytes.Skip(1).ToArray())));
            Assert.Equal("253412", Hex(segment.Write()));
        }
    }
}
