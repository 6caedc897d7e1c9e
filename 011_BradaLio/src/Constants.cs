/*
 * Interface languages with numeric codes and readable names from Description attributes.
 */
using System.ComponentModel;

namespace BradaLio
{
	static class Constants
	{
		public enum Languages
		{
			[Description("English")]
			EN = 1,
			[Description("Spanish")]
			ES = 2,
			[Description("French")]
			FR = 3
		}
	}
}
