/*
 * Describes text commands sent over a CAN data stream and keeps the reply each one gets. Read
 * fills the first brace placeholder of Command with SendParameter, sends the result under
 * MessageId, and on success stores the reply, which Value then returns without its prefix.
 * CanReadCommands holds shared static instances, so a parameter set or reply stored on one is seen
 * by every caller using it.
 */
namespace CanOpen
{
    public class CanReadCommand
    {
        public string Command { get; set; }
        public string ResponsePrefix { get; set; }
        public string SendParameter { get; set; }
        private string RawValue { get; set; }

        /// <summary>
        /// ResponsePrefix marks with $ where the value begins; dropping the $ gives the literal
        /// prefix, and every occurrence of it is removed, so a reply "fan,speed,1200" with prefix
        /// "fan,speed,$" yields "1200". Null until a Read has succeeded.
        /// </summary>
        public string Value => RawValue?.Replace(ResponsePrefix.Replace("$", ""), "");

        public bool Read(CanDataStream stream)
        {
            string sendCommand = Command;
            if (SendParameter != null)
            {
                // Only the first braced span is replaced, braces included: for "aux,w{index},on"
                // start is 5 and the closing brace is at 11, so end is 12, giving "aux,w" + "1" +
                // ",on". Without a SendParameter the command goes out unchanged, braces and all.
                int start = Command.IndexOf('{');
                if (start > -1)
                {
                    int end = Command.IndexOf('}', start) + 1;
                    sendCommand = Command.Substring(0, start) + SendParameter + Command.Substring(end, Command.Length - end);
                }
            }
            // If sending fails RawValue is left as it was, so Value still returns the reply of the
            // last successful read.
            if (stream.SendCommand(sendCommand, MessageId))
            {
                RawValue = stream.ReadCommandResponse();
                return true;
            }
            return false;
        }

        /// <summary>
        /// The air handler is the default target; the MCB commands below override it.
        /// </summary>
        public Message MessageId { get; set; } = Message.PcToolToAirHandler;
    }

    public static class CanReadCommands
    {
        public static CanReadCommand WjRelayControl = new CanReadCommand { Command = "aux,wj,freq,dutycycle", ResponsePrefix = "aux,wj,$" };
        public static CanReadCommand AuxRelayOn = new CanReadCommand { Command = "aux,w{index},on", SendParameter = "1", ResponsePrefix = "aux,w$" };
        public static CanReadCommand AuxRelayOff = new CanReadCommand { Command = "aux,w{index},off", SendParameter = "1", ResponsePrefix = "aux,w$" };
        /// <summary>
        /// The range inside the placeholder is only text; Read replaces the whole braced span and
        /// does not check the value.
        /// </summary>
        public static CanReadCommand SetBlowerCfm = new CanReadCommand { Command = "fan,on,{cfm[0-2500]}", SendParameter = "1", ResponsePrefix = "fan,on,$" };
        public static CanReadCommand FanOff = new CanReadCommand { Command = "fan,off", ResponsePrefix = "fan,$" };
        public static CanReadCommand BlowerSpeed = new CanReadCommand { Command = "fan,read,speed", ResponsePrefix = "fan,speed,$" };
        public static CanReadCommand BlowerTorque = new CanReadCommand { Command = "fan,read,torque", ResponsePrefix = "fan,torque,$" };
        public static CanReadCommand BlowerCfm = new CanReadCommand { Command = "fan,read,cfm", ResponsePrefix = "fan,cfm,$" };
        public static CanReadCommand BlowerPower = new CanReadCommand { Command = "fan,read,power", ResponsePrefix = "fan,power,$" };
        public static CanReadCommand BlowerStatus = new CanReadCommand { Command = "fan,read,status", ResponsePrefix = "fan,status,$" };
        public static CanReadCommand SensorValues = new CanReadCommand { Command = "ah,read,{sensorname}", SendParameter = "rettemp", ResponsePrefix = "ah,$" };
        public static CanReadCommand AlarmValue = new CanReadCommand { Command = "ah,read,alarms", ResponsePrefix = "ah,alarms,$" };
        public static CanReadCommand EevOpen = new CanReadCommand { Command = "eev,open", ResponsePrefix = "eev,$" };
        public static CanReadCommand EevClose = new CanReadCommand { Command = "eev,close", ResponsePrefix = "eev,$" };
        public static CanReadCommand EevPosition = new CanReadCommand { Command = "eev,position,{value}", SendParameter = "1", ResponsePrefix = "eev,$" };
        public static CanReadCommand SwitchStatus = new CanReadCommand { Command = "ah,read,{switchname}", SendParameter = "extsw1", ResponsePrefix = "ah,$" };
        public static CanReadCommand AuxConfiguration = new CanReadCommand { Command = "aux,read,config", ResponsePrefix = "aux,config,$" };
        public static CanReadCommand SoftwareVersion = new CanReadCommand { Command = "ah,read,swver", ResponsePrefix = "ah,swver,$" };
        public static CanReadCommand SerialNumber = new CanReadCommand { Command = "ah,read,sernum", ResponsePrefix = "ah,sernum,$" };
        public static CanReadCommand ModelNumber = new CanReadCommand { Command = "ah,read,modelnum", ResponsePrefix = "ah,modelnum,$" };
        public static CanReadCommand MCBA2LSensor1Reading = new CanReadCommand { Command = "mcb,read,a2l1",               ResponsePrefix = "mcb,a2l1,$", MessageId = Message.PcToolToMcb };
        public static CanReadCommand MCBA2LSensor1Alarm = new CanReadCommand { Command = "mcb,read,a2l1,{value}", SendParameter = "40054", ResponsePrefix = "mcb,a2l1,$", MessageId = Message.PcToolToMcb };

        /// <summary>
        /// Static initializers run in textual order, so this array must stay below the fields it
        /// lists or its entries would be null; the two MCB commands are not in it.
        /// </summary>
        public static CanReadCommand[] All = { WjRelayControl, ModelNumber, AuxRelayOn, AuxRelayOff, SetBlowerCfm, FanOff, BlowerSpeed, BlowerTorque, BlowerCfm, BlowerPower, BlowerStatus, SensorValues, AlarmValue, AuxConfiguration, SoftwareVersion, SerialNumber, EevOpen, EevClose, EevPosition, SwitchStatus };
    }
}
