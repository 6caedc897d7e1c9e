/*
 * Loads one flowmeter's serial Modbus settings from a DataRow and builds fixed lists of the
 * registers, coils and discrete inputs it exposes. The constructor first copies the port, node
 * address, framing, tag prefix and fluid from same-named columns, then fills the three
 * BlockingCollections with standard entries. Those collections, together with the port settings
 * and the MTU master, are what other code works with. PortName is derived from CommPort on each
 * read, so changing CommPort changes the port name at once.
 */
using System;
using System.Collections.Concurrent;
using System.ComponentModel;
using System.IO.Ports;
using System.Windows.Forms;
using CytaLio.Transport;
using Modbus.Device;

namespace CytaLio.Transport
{
    public class Flowmeter
    {
        #region enums
        /// <summary>
        /// The Description text is the display form of each value, and the numeric value equals the
        /// bit count, so an int cast gives 7 or 8 directly.
        /// </summary>
        public enum FlowmeterDataBits : int
        {
            [Description("7")]
            DATA_7 = 7,

            [Description("8")]
            DATA_8 = 8
        }

        /// <summary>
        /// Each numeric value is the baud rate itself, so casting BAUD_38400 to int gives 38400
        /// with no lookup table.
        /// </summary>
        public enum FlowmeterBaudRates : int
        {
            [Description("9600")]
            BAUD_9600 = 9600,
            [Description("19200")]
            BAUD_19200 = 19200,
            [Description("38400")]
            BAUD_38400 = 38400
        }

        public enum FluidType : int
        {
            /// <summary>
            /// Values are fixed at 0 through 12 because the constructor casts a stored number
            /// straight to this enum, so reordering members would change what stored rows mean.
            /// </summary>
            RAD = 0,
            DEF = 1,
            ATF = 2,
            DOT4 = 3,
            Wiper = 4,
            Fuel = 5,
            R410A = 6,
            R407A = 7,
            R407C = 8,
            R404A = 9,
            R404C = 10,
            R134A = 11,
            NONE = 12,
        }

        #endregion
        #region Public Properties
        /// <summary>
        /// The setters are public, so assigning a new collection after construction drops the
        /// standard entries the constructor added.
        /// </summary>
        public System.Collections.Concurrent.BlockingCollection<FlowmeterInput> Inputs
        {
            get; set;
        } = new BlockingCollection<FlowmeterInput>();

        public System.Collections.Concurrent.BlockingCollection<FlowmeterRegister> Registers
        {
            get; set;
        } = new BlockingCollection<FlowmeterRegister>();

        public System.Collections.Concurrent.BlockingCollection<FlowmeterCoil> Coils
        {
            get; set;
        } = new BlockingCollection<FlowmeterCoil>();

        public string TagPrefix
        {
            get; set;
        } = "Flowmeter1_";

        #endregion

        #region Constructors
        /// <summary>
        /// Direct casts throw InvalidCastException when a column holds DBNull or a different boxed
        /// type, while Display and TagPrefix become null on DBNull because of the as operator.
        /// </summary>
        public Flowmeter(System.Data.DataRow dr)
        {
            Display = dr["Display"] as string;
            // Convert.ToByte throws OverflowException for values above 255, so node addresses
            // outside the byte range fail here.
            NodeAddress = Convert.ToByte(dr["NodeAddress"]);
            CommPort = (int)dr["CommPort"];
            BaudRate = (Flowmeter.FlowmeterBaudRates)dr["BaudRate"];
            StopBits = (StopBits)dr["StopBits"];
            DataBits = (int)dr["DataBits"];
            Parity = (Parity)dr["Parity"];
            TagPrefix = dr["TagPrefix"] as string;
            // On DBNull R134A (11) is used; otherwise the boxed value is unboxed to the enum, so a
            // stored int 3 gives DOT4.
            Fluid = (FluidType)(dr["Fluid"] == DBNull.Value ? FluidType.R134A : dr["Fluid"]);

            CreateStandardRegisters();
            CreateStandardCoils();
            CreateStandardInputs();
        }



        /// <summary>
        /// Float points take two registers each, so their addresses step by 2 (20247, 20249, ...);
        /// Pressure starts at 20257, leaving 20255 out. Unit codes take one register each, and
        /// 40043 is not listed.
        /// </summary>
        private void CreateStandardRegisters()
        {    
            Registers.Add(new FlowmeterRegister(20247, "Mass Flow Rate", 2, FlowmeterRegisterResolver.RegisterType.Float));
            Registers.Add(new FlowmeterRegister(20249, "Density", 2, FlowmeterRegisterResolver.RegisterType.Float));
            Registers.Add(new FlowmeterRegister(20251, "Temperature", 2, FlowmeterRegisterResolver.RegisterType.Float));
            Registers.Add(new FlowmeterRegister(20253, "Volume Flow Rate", 2, FlowmeterRegisterResolver.RegisterType.Float));
            Registers.Add(new FlowmeterRegister(20257, "Pressure", 2, FlowmeterRegisterResolver.RegisterType.Float));
            Registers.Add(new FlowmeterRegister(20259, "Mass Total", 2, FlowmeterRegisterResolver.RegisterType.Float));
            Registers.Add(new FlowmeterRegister(20261, "Volume Total", 2, FlowmeterRegisterResolver.RegisterType.Float));
            Registers.Add(new FlowmeterRegister(20263, "Mass Inventory", 2, FlowmeterRegisterResolver.RegisterType.Float));
            Registers.Add(new FlowmeterRegister(20265, "Volume Inventory", 2, FlowmeterRegisterResolver.RegisterType.Float));
            Registers.Add(new FlowmeterRegister(40039, "Mass Flow Unit", 1, FlowmeterRegisterResolver.RegisterType.Lookup));
            Registers.Add(new FlowmeterRegister(40040, "Density Unit", 1, FlowmeterRegisterResolver.RegisterType.Lookup));
            Registers.Add(new FlowmeterRegister(40041, "Temperature Unit", 1, FlowmeterRegisterResolver.RegisterType.Lookup));
            Registers.Add(new FlowmeterRegister(40042, "Volume Flow Unit", 1, FlowmeterRegisterResolver.RegisterType.Lookup));

            Registers.Add(new FlowmeterRegister(40044, "Pressure Unit", 1, FlowmeterRegisterResolver.RegisterType.Lookup));
        }

        /// <summary>
        /// Coil numbers 3, 4 and 5 become read addresses 2, 3 and 4 through
        /// FlowmeterCoil.ReadAddress.
        /// </summary>
        private void CreateStandardCoils()
        {
            Coils.Add(new FlowmeterCoil(3, "Reset Totalizers"));
            Coils.Add(new FlowmeterCoil(4, "Reset Inventories"));
            Coils.Add(new FlowmeterCoil(5, "Perform Zero Calibration"));
        }

        private void CreateStandardInputs()
        {
            Inputs.Add(new FlowmeterInput(10068, "Zero Calibration In Progress", FlowmeterInput.InputType.Boolean));
        }

        public FluidType Fluid { get; set; }

        #endregion

        /// <summary>
        /// Kept as a plain int rather than FlowmeterDataBits, so the constructor accepts any
        /// integer in the DataBits column.
        /// </summary>
        public int DataBits { get; set; } = 8;

        /// <summary>
        /// Null until some caller assigns a master; nothing in this class creates one.
        /// </summary>
        public ModbusSerialMaster MTU { get; set; } = null;

        public FlowmeterBaudRates BaudRate { get; set; } = FlowmeterBaudRates.BAUD_38400;

        public Parity Parity { get; set; } = Parity.None;

        public StopBits StopBits { get; set; } = StopBits.One;


        public string PortName
        {
            get
            {
                // CommPort 3 gives "COM3", and the unassigned value 0 still gives "COM0".
                return "COM" + CommPort.ToString();
            }
        }

        /// <summary>
        /// Current Value of Comm Port. Use 0 for unassigned instruments
        /// </summary>
        public int CommPort { get; set; } = 1;

        /// <summary>
        /// Node Address must be 1 - 255 for modbus.  0 For other comms unassigned.
        /// </summary>
        public byte NodeAddress { get; set; } = 1;

        /// <summary>
        /// Description of instrument
        /// </summary>
        public string Display { get; set; } = "Flowmeter";

    }
}
