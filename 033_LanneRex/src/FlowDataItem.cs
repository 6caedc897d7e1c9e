/*
 * Wraps one device setting: its label, its address and its expected value. The runtime type of
 * DefaultValue picks the Modbus access for both Read and Write: coil for a bool, two holding
 * registers for a float, otherwise one register.
 */
namespace LanneRex {
	public class FlowDataItem {
		protected ushort Register { get; }
		protected internal object DefaultValue { get; }

		protected internal string Description { get; }

		protected internal FlowDataItem(string desc, ushort reg, object value) {
			Description = desc;
			Register = reg;
			DefaultValue = value;
		}

		public void Write(object value) {
			
			if (DefaultValue is bool) {
				FlowmeterTools.WriteCoil(Register, (bool)value);
			} else {
				FlowmeterTools.WriteElement(Register, value, DefaultValue is float);
			}
		}

		public void WriteDefault() {
			Write(DefaultValue);
		}

		/// <summary>
		/// Any exception becomes "", the marker that callers test for.
		/// </summary>
		public object Read() {
			try {
				if (DefaultValue is float) {
					return FlowmeterTools.ToFloat(FlowmeterTools.ReadElement(Register, true));
				}
				if (DefaultValue is bool) {
					return FlowmeterTools.ReadCoil(Register);
				}
				return FlowmeterTools.ReadElement(Register)[0];
			} catch (System.Exception) { return ""; }
		}
	}
}
