/*
 * Decodes an integer fault bitmask into the list of alarm faults whose bits are set, skipping
 * three excluded faults.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace CanOpen
{
    public static class AlarmFaults
    {
        private static IEnumerable<AlarmFault> RequiredFaults =>
                Enum.GetValues(typeof(AlarmFault))
                    .Cast<AlarmFault>()
                    .Except(new[] { AlarmFault.ExtSwitch1Open, AlarmFault.ExtSwitch2Open, AlarmFault.SupTempFault });

        /// <summary>
        /// A fault spanning several bits is listed if any one of them is set.
        /// </summary>
        public static List<AlarmFault> ActiveFaults(int faultStorage) =>
            RequiredFaults.Where(value => (faultStorage & (int)value) != 0).ToList();

    }
}
