/*
 * Constructors mark this system online and not working offline, and BeginPolling is overridden to
 * do nothing.
 */
using System.Data;
using LZ4;

namespace DorsaTia {
 public class DataservSystem_Legacy_2_5 : DataservSystem {

	public DataservSystem_Legacy_2_5(DataRow dr) : base(dr, false) {
	 WorkingOffline = false;
	 bOnline = true;
	}

	public DataservSystem_Legacy_2_5() {
	 WorkingOffline = false;
	 bOnline = true;
	}

	public override void BeginPolling() { }

 }

}
