/*
 * Unit tests for the TelraNix device and configuration helpers: the customization handler reading
 * from a file or through the engine, the ABS bridge message sender and its error history, stepper
 * packet framing over a stream, sniffer settings from XML, and PCAN gateway frame parsing.
 * FakeStepper takes the place of the port's stream: it records what PacketTransport writes and
 * queues a matching acknowledge behind the read position. Tools.pRP1210_SendMessage is swapped for
 * a delegate that captures the outgoing bytes.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using AlveZa.Components.Tags;
using TelraNix;
using TelraNix.BrineNex;
using TelraNix.BrineNex.Madison;
using TelraNix.GaldeRix;
using TelraNix.RP1210_DPA_5;
using Xunit;

public class TelraNixTests
{
    static string TestData(string name) => Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TestData", name);

    [Fact]
    public void Customizations_AreReadFromAFileOrTheEngine_AndAPlaceholderIsWrittenWhenMissing()
    {
        // A fresh folder, deleted in finally, holds the customizations file that the singleton
        // handler is pointed at.
        string dir = Path.Combine(Path.GetTempPath(), "Customizations_" + Guid.NewGuid().ToString("N"));
        string file = Path.Combine(Directory.CreateDirectory(dir).FullName, "Customizations.xml");
        var handler = CustomizationHandler.GetInstance();
        handler.FilePath = file;
        try
        {
            // With no file yet, IsEnabled answers false and writes a placeholder file, whose fixed
            // write time the next assert checks.
            Assert.False(handler.IsEnabled("OptionCodes"));
            Assert.True(File.Exists(file));
            Assert.Equal(new DateTime(2000, 1, 1), File.GetLastWriteTime(file));

            // The overwritten file is picked up by the next IsEnabled without resetting the
            // handler. Names match regardless of case, and GetCustomization returns the name
            // upper-cased.
            File.Copy(TestData("Customizations.xml"), file, true);
            Assert.True(handler.IsEnabled("OptionCodes"));
            Assert.False(handler.IsEnabled("GalneLia"));
            Assert.False(handler.IsEnabled("Unknown"));
            CustomizationItem item = handler.GetCustomization("optioncodes");
            Assert.Equal(new object[] { "OPTIONCODES", CustomizationLocation.None, CustomizationType.None, "a|b|c", "Option codes", "_" },
                new object[] { item.Name, item.Location, item.Type, item.CustomData, item.Description, item.License });
            Assert.Equal("L-1", handler.GetCustomization("GalneLia").License);

            // The same file served by the engine stand-in.
            handler.FilePath = $"http://127.0.0.1:{new EngineStandIn.Engine(dir).Listen(0)}/%%SPECIAL::CONFIGURATIONDATAPATH%%Customizations.xml";
            // The file is edited on disk after FilePath points at the engine, so GalneLia turning
            // true shows the handler read it through the engine, which serves the same folder.
            File.WriteAllText(file, File.ReadAllText(file).Replace("<Enabled>false", "<Enabled>true"));
            Assert.True(handler.IsEnabled("GalneLia"));
        }
        finally { Directory.Delete(dir, true); }
    }

    [Fact]
    public void AbsBridge_SendsAFixedHeaderAndTheEightPayloadBytes()
    {
        byte[] sent = null;
        short size = 0;
        // The replacement driver entry point captures the bytes and length that would go out and
        // reports success with 0.
        Tools.pRP1210_SendMessage = (id, msg, n, notify, block) => { sent = msg; size = n; return 0; };

        // GetBytesFromString accepts the double space. The eight payload bytes go out behind a
        // five-byte header, thirteen bytes in all, and the payload's second byte, 0x10, becomes
        // LastCommand.
        Assert.True(Tools.SendAwaitedMessage(3, Tools.GetBytesFromString("02  10 F0 00 00 00 00 00")));
        Assert.Equal("01 1B DA 0B FA 02 10 F0 00 00 00 00 00", Tools.GetHexStringFromBytes(sent.Take(size).ToArray()));
        Assert.Equal(0x10, Tools.LastCommand);
        // A payload of two bytes instead of eight makes SendMessage return false.
        Assert.False(Tools.SendMessage(3, new byte[] { 2, 0x3E }));
        // ByteIndexOf finds 0B FA at index 3 of the captured bytes.
        Assert.Equal(3, Tools.ByteIndexOf(sent, new byte[] { 0x0B, 0xFA }));
    }

    [Fact]
    public void AbsBridge_KeepsTheLastThreeErrorsNewestFirst()
    {
        AbsBridge.Tags = new TagList();
        AbsBridge.Tags.TagGroups.Add(new TagGroup("BELTADORTAGS", "", 0, ""));
        // Four errors go into a three-slot history: codes 4, 3 and 2 are kept in slots 0 to 2, and
        // the oldest, 1, is dropped.
        foreach (int reason in new[] { 1, 2, 3, 4 }) AbsBridge.ErrorReceived(reason);
        TagGroup tags = AbsBridge.Tags.TagGroups["BELTADORTAGS"];
        Assert.Equal(new object[] { 4, 3, 2 }, Enumerable.Range(0, 3).Select(i => tags.Tags.Get($"NORDEVEX_ERR_CODE_{i}").Value));
    }

    /// <summary>A stepper on the port's stream: answers each request with an acknowledge carrying ReplyData.</summary>
    class FakeStepper : MemoryStream
    {
        public List<byte> Received = new List<byte>();
        public byte[] ReplyData;
        /// <summary>
        /// Each Write is taken as one whole request. Bytes 5 and 6 of everything received so far
        /// are echoed in the reply, so it is the first request's values that are used.
        /// </summary>
        public override void Write(byte[] buffer, int offset, int count)
        {
            Received.AddRange(buffer.Skip(offset).Take(count));
            var reply = new StepperPacket(0x06, 0x01, (byte)(ReplyData.Length + 2), 0x80, Received[5], Received[6], ReplyData).GetBytes();
            // The reply is appended at the end of the stream and the read position is put back, so
            // the next Read returns the reply.
            long at = Position;
            Position = Length;
            base.Write(reply, 0, reply.Length);
            Position = at;
        }
    }

    [Fact]
    public void StepperPacket_IsFramedWithItsChecksum_AndTheAcknowledgeIsReadBack()
    {
        var stepper = new FakeStepper { ReplyData = new byte[] { 0x00, 0x08, 0x01, 0x5E } };
        StepperPacket reply = PacketTransport.Exchange(stepper, PacketTransport.Compressor1.GetBytes());

        Assert.Equal(new byte[] { 0x1C, 0x01, 0x06, 0x09, 0x40, 0x0B, 0x0D, 0x00, 0x08, 0x01, 0x00, 0x00, 0x5E, 0x0B, 0xF6 }, stepper.Received);
        Assert.True(reply.IsAcknowledge());
        // The parsed acknowledge must rebuild to the same bytes as a packet with length 6, which
        // is four data bytes plus two, and with object and command 0x0B and 0x0D echoed from the
        // request.
        Assert.Equal(new StepperPacket(0x06, 0x01, 6, 0x80, 0x0B, 0x0D, stepper.ReplyData).GetBytes(), reply.GetBytes());
    }

    [Fact]
    public void StepperPacket_AppendedData_IsCountedInTheLengthWithObjectAndCommand()
    {
        // Length starts at 3 for one data byte, one plus two. Appending two bytes raises it to 5,
        // the same as building the packet with three data bytes.
        var packet = new StepperPacket(0x01, 0x06, 0x03, 0x40, 0x07, 0x09, new byte[] { 0x01 }).AppendData(new byte[] { 0x02, 0x03 });
        Assert.Equal(new StepperPacket(0x01, 0x06, 0x05, 0x40, 0x07, 0x09, new byte[] { 0x01, 0x02, 0x03 }).GetBytes(), packet.GetBytes());
    }

    [Fact]
    public void Sniffer_SettingsAreReadWhileTheFileIsOpenForReadingElsewhere()
    {
        // GetSettings succeeding while this read handle is still open shows that it opens the file
        // with read sharing.
        using (File.OpenRead(TestData("Sniffer.xml")))
            Assert.Equal("ST7", SnifferSettings.GetSettings(TestData("Sniffer.xml")).StationCode);
    }

    [Fact]
    public void Sniffer_SettingsModelsAndGuides_AreReadFromXml()
    {
        SnifferSettings settings = SnifferSettings.GetSettings(TestData("Sniffer.xml"));
        Assert.True(settings.DisableZero);
        Assert.Equal(19200, settings.InficonBaud);
        Assert.Equal("ST7", settings.StationCode);
        Assert.Equal("G1", settings.MoMappings["1002"]);
        Assert.Equal("G1", settings.SkuMappings["S-9"]);

        Model model = Sniffer.GetModels(TestData("Sniffer.xml")).Single();
        Assert.Equal(new[] { "A100", "A200" }, model.Types);
        IGuide guide = model.Guide;
        Assert.Equal(new object[] { "G1", 5, 2, 3, 1.5f, 4.5f, 2f, 0.5f, 3f }, new object[] { guide.Name, guide.ProgramNumber, guide.NumberOfJoints, guide.GasNumber, guide.GasA, guide.MeasureTime, guide.WaitTime, guide.GlobalLow, guide.GlobalHigh });
        Assert.Equal(new[] { 0.1f, 0.2f, 0f }, guide.LowLimits.Take(3));
        Assert.Equal(new[] { 1.1f, 1.2f }, Sniffer.GetGuides(TestData("Sniffer.xml")).Last().HighLimits.Take(2));
    }

    [Fact]
    public void PcanFrame_ParsesTheHeaderAndWritesTheSameBytesBack()
    {
        byte[] packet = { 0x00, 0x24, 0x00, 0x90, 1, 2, 3, 4, 5, 6, 7, 8, 0x10, 0, 0, 0, 0x20, 0, 0, 0, 0x01, 0x08, 0x00, 0x02, 0x00, 0x00, 0x01, 0x23,
                          0xA0, 0xA1, 0xA2, 0xA3, 0xA4, 0xA5, 0xA6, 0xA7 };
        // The constructor parses the header fields from the raw packet. CANDATA is the eight bytes
        // from offset 28 on, and GetBytes must rebuild the exact input.
        var frame = new PCAN_GATEWAY_CAN_FD_FRAME(packet);

        Assert.Equal(new object[] { (ushort)36, (ushort)0x90, (uint)0x10, (byte)1, (byte)8, (ushort)2, (uint)0x123 },
            new object[] { frame.Length, frame.MessageType, frame.TimeStampLow, frame.Channel, frame.DLC, frame.Flags, frame.CANID });
        Assert.Equal(packet.Skip(28), frame.CANDATA);
        Assert.Equal(packet, frame.GetBytes());
    }
}
