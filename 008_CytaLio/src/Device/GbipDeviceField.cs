/*
 * Describes one instrument field: its tag, the command text used to read or write it, and how
 * often and when it should be read. GetData performs one serial exchange for the field. It picks
 * the command by CommandMode, puts Value into it, sends it followed by LineTerminator, and stores
 * the reply line back into Value. Value therefore holds the outgoing argument before the call and
 * the reply after it.
 */
using System;
using System.IO.Ports;
using Microsoft.VisualBasic;

namespace CytaLio.Device
{
    /// <summary>
    /// Device Script Command
    /// </summary>
    [Serializable()]
    public class GbipDeviceField
    {
        /// <summary>
        /// GetData does not update this. It stays at DateTime.MinValue until a caller sets it.
        /// </summary>
        public DateTime LastRead { get; set; } = DateTime.MinValue;

        public GbipDeviceField(string sTagName, string sReadCommand, string sWriteCommand, int iReadInterval, DeviceReadConditions iReadCondition = DeviceReadConditions.Always)
        {
            TagName = sTagName;
            ReadCommand = sReadCommand;
            WriteCommand = sWriteCommand;
            ReadCondition = iReadCondition;
            ReadInterval = iReadInterval;
        }

        public DeviceCommandMode CommandMode { get; set; }
        public DeviceReadConditions ReadCondition { get; set; }
        public int ReadInterval { get; set; }
        public string TagName { get; set; }
        public string ReadCommand { get; set; }
        public string WriteCommand { get; set; }
        public string Value { get; set; }
        public string LineTerminator { get; set; }
        /// <summary>
        /// Device command mode
        /// </summary>
        public enum DeviceCommandMode
        {
            CommandModeRead,

            CommandModeWrite,
        }

        /// <summary>
        /// Device command condition runtime operation
        /// </summary>
        public enum DeviceReadConditions
        {
            Never,

            Always,

            In_Cycle,
        }

        public bool GetData(SerialPort stream)
        {
            try
            {

                if (stream == null
                )
                {
                    throw new ArgumentNullException("stream");
                }

                // Clearing both buffers first keeps bytes left over from an earlier exchange from
                // being read as this reply.
                stream.DiscardInBuffer();
                stream.DiscardOutBuffer();

                string command = "";

                command = (this.CommandMode == DeviceCommandMode.CommandModeRead ? ReadCommand : WriteCommand);
                // Each %% is replaced by the current Value. For example, a write command "*SET %%"
                // with Value "5" becomes "*SET 5".
                if (command.Contains("%%"))
                {
                    command = Strings.Replace(command, "%%", Value);
                }
                try
                {
                    stream.Write(command + LineTerminator);
                }
                catch (Exception ex)
                {
                    return false;
                }
                // Blocks until LineTerminator arrives, and the terminator is left out of the
                // result. A timeout or a closed port throws, so the call returns false and Value
                // keeps its old content.
                Value = stream.ReadTo(LineTerminator);
            }
            catch (Exception ex)
            {
                return false;
            }

            return true;
        }
    }
}
