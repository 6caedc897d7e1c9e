/*
 * Writes one snapshot of named string values to a binary stream and reads it back in the same
 * order: frame number, timestamp, value count, then a name and value per entry. Writing empties
 * the list, so the next frame starts fresh.
 */
using AlveZa.Components.Tags;
using System;
using System.Collections.Generic;
using System.IO;

namespace MeldeNor.Capture.Model
{
    public class CaptureFrame
    {
        public uint FrameNumber { get; set; }
        public DateTime Time { get; set; }
        public List<CaptureValue> Values { get; set; } = new List<CaptureValue>();

        public void WriteFrame(CaptureStream captureStream)
        {
            captureStream.Writer.Write(FrameNumber);
            // The clock is read at write time, not taken from the Time property, so the Time read
            // back is the moment the frame was written.
            captureStream.Writer.Write(DateTime.Now.ToBinary());

            // Write the number of values
            captureStream.Writer.Write(Values.Count);
            foreach (var value in Values)
            {
                captureStream.Writer.Write(value.Name);
                captureStream.Writer.Write(value.Value);
            }
            // Clear the values for the next frame
            Values.Clear();
        }

        public static CaptureFrame ReadFrame(BinaryReader binaryReader)
        {
            try
            {
                var frame = new CaptureFrame
                {
                    FrameNumber = binaryReader.ReadUInt32(),
                    Time = DateTime.FromBinary(binaryReader.ReadInt64())
                };
                var valueCount = binaryReader.ReadInt32();
                for (var i = 0; i < valueCount; i++)
                {
                    // Time is set in the initializer before this loop, so each value copies the
                    // frame's timestamp.
                    frame.Values.Add(new CaptureValue(binaryReader.ReadString(), binaryReader.ReadString(), frame));
                }
                return frame;
            }
            catch (Exception ex)
            {
                // Any read failure, such as reaching end of stream, yields null.
                Console.WriteLine(ex.Message);
                return null;
            }
        }
    }
} 
