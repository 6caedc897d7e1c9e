/*
 * Registers the instrument's command set as named fields on the base device. Each field pairs a
 * query string with an optional write form and one of the base class read conditions. Besides the
 * fixed fields, two loops generate numbered groups: eight fields per program for programs 1 to 19,
 * and one leak-rate query per point for points 1 to 99. Nothing here sends a command itself.
 */
using System;
using System.Data;

using AlveZa;

namespace CytaLio.Device
{
    public class InficonP3000 : AbstractGbipDevice
    {
        /// <summary>
        /// The class adds no state of its own, and the data row goes straight to the base
        /// constructor.
        /// </summary>
        public InficonP3000(DataRow dataRow) : base(dataRow) { }
        #region Overrides of AbstractGbipDevice
        /// <summary>
        /// Adds 286 fields: 22 fixed ones, 152 from the program loop, 99 from the point loop and 13
        /// after it.
        /// </summary>
        protected override void InitializeFields()
        {
            // Fields with an empty write form, such as this one, are read-only.
            Fields.Add(new GbipDeviceField("InficonLiveReading", "*READ?", "", 200));
            Fields.Add(new GbipDeviceField("InficonVolume", "*CONFIG:VOLUME?", "*CONFIG:VOLUME %%", 1000));
            Fields.Add(new GbipDeviceField("SnifferAudio", "*CONFIG:SNIFF?", "*CONFIG:SNIFF %%", 1000));
            Fields.Add(new GbipDeviceField("InficonStatus", "*STATUS?", "", 200));
            Fields.Add(new GbipDeviceField("InficonStatus_LeakGas", "*STATUS:LEAK:Gas?", "", 1000));
            Fields.Add(new GbipDeviceField("InficonStatus_LeakNominal", "*STATUS:LEAK:LRN?", "", 1000));
            Fields.Add(new GbipDeviceField("InficonStatus_LeakEffective", "*STATUS:LEAK:LRE?", "", 1000));
            Fields.Add(new GbipDeviceField("InficonStatus_ZeroStatus", "*CONFIG:ZERO?", "*CONFIG:ZERO %%", 1000));
            Fields.Add(new GbipDeviceField("InficonStatus_ZeroTime", "*CONFIG:ZEROTIME?", "*CONFIG:ZEROTIME %%", 1000));
            // InficonZero has a query but is marked Never, and its write form has no %%, unlike
            // most write forms here.
            Fields.Add(new GbipDeviceField("InficonZero", "*ZERO?", "*ZERO", 200, GbipDeviceField.DeviceReadConditions.Never));
            Fields.Add(new GbipDeviceField("InficonCurrentFlow", "*MEAS:FLOW?", "", 2000));
            Fields.Add(new GbipDeviceField("InficonErrorStatus", "*STAT:ERR?", "", 3000));
            // From here on, the unnumbered program fields use In_Cycle. The exception is
            // InficonIGuideProgramNumber, whose write form is the fixed text *PROG:ENAB ON.
            Fields.Add(new GbipDeviceField("InficonIGuideGlobalLevel", "*MEAS:GLOBAL?", "*MEAS:GLOBAL %%", 220, GbipDeviceField.DeviceReadConditions.In_Cycle));
            Fields.Add(new GbipDeviceField("InficonIGuideProgramSet", "*CONF:PROG?", "*CONF:PROG %%", 220, GbipDeviceField.DeviceReadConditions.In_Cycle));
            Fields.Add(new GbipDeviceField("InficonIGuideProgramNumber", "*PROG:ENAB?", "*PROG:ENAB ON", 200, GbipDeviceField.DeviceReadConditions.Never));
            Fields.Add(new GbipDeviceField("InficonIGuideProgramName", "*PROG:NAME?", "*PROG:NAME %%", 400, GbipDeviceField.DeviceReadConditions.In_Cycle));
            Fields.Add(new GbipDeviceField("InficonIGuideGas", "*PROG:GAS?", "*PROG:GAS %%", 1000, GbipDeviceField.DeviceReadConditions.In_Cycle));
            Fields.Add(new GbipDeviceField("InficonIGuideGasNumber", "*PROG:NR?", "*PROG:NR %%", 100, GbipDeviceField.DeviceReadConditions.In_Cycle));
            Fields.Add(new GbipDeviceField("InficonIGuideSniffPoints", "*PROG:POINTS?", "*PROG:POINTS %%", 50, GbipDeviceField.DeviceReadConditions.In_Cycle));
            Fields.Add(new GbipDeviceField("InficonIGuideMeasureTime", "*PROG:MEAStime?", "*PROG:MEAStime %%", 200, GbipDeviceField.DeviceReadConditions.In_Cycle));
            Fields.Add(new GbipDeviceField("InficonIGuideWaitTime", "*PROG:WAITtime?", "*PROG:WAITtime %%", 200, GbipDeviceField.DeviceReadConditions.In_Cycle));
            Fields.Add(new GbipDeviceField("InficonIGuideGlobalTrigger", "*PROG:TRIGGER?", "*PROG:TRIGGER %%", 200, GbipDeviceField.DeviceReadConditions.In_Cycle));

            // The loop runs for i from 1 to 19 because the bound is exclusive. Each pass adds
            // eight fields with the suffix _i, whose commands put i after *PROG:. For i = 3 the
            // name field is InficonIGuideProgramName_3, queried with *PROG:3:NAME? and written
            // with *PROG:3:NAME %%. All of these use 550 and Never, unlike the unnumbered program
            // fields above.
            for (int i = 1; i < 20; i++)
            {
                // The enable write form is the fixed text *PROG:{i}:ENAB ON, in the same shape as
                // the unnumbered InficonIGuideProgramNumber field.
                Fields.Add(new GbipDeviceField(String.Format("InficonIGuideProgramNumber_{0}", i), String.Format("*PROG:{0}:ENAB?", i), String.Format("*PROG:{0}:ENAB ON", i), 550, GbipDeviceField.DeviceReadConditions.Never));
                Fields.Add(new GbipDeviceField(String.Format("InficonIGuideProgramName_{0}", i), String.Format("*PROG:{0}:NAME?", i), String.Format("*PROG:{0}:NAME %%", i), 550, GbipDeviceField.DeviceReadConditions.Never));
                Fields.Add(new GbipDeviceField(String.Format("InficonIGuideGas_{0}", i), String.Format("*PROG:{0}:GAS?", i), String.Format("*PROG:{0}:GAS %%", i), 550, GbipDeviceField.DeviceReadConditions.Never));
                Fields.Add(new GbipDeviceField(String.Format("InficonIGuideGasNumber_{0}", i), String.Format("*PROG:{0}:NR?", i), String.Format("*PROG:{0}:NR %%", i), 550, GbipDeviceField.DeviceReadConditions.Never));
                Fields.Add(new GbipDeviceField(String.Format("InficonIGuideSniffPoints_{0}", i), String.Format("*PROG:{0}:POINTS?", i), String.Format("*PROG:{0}:POINTS %%", i), 550, GbipDeviceField.DeviceReadConditions.Never));
                Fields.Add(new GbipDeviceField(String.Format("InficonIGuideMeasureTime_{0}", i), String.Format("*PROG:{0}:MEAStime?", i), String.Format("*PROG:{0}:MEAStime %%", i), 550, GbipDeviceField.DeviceReadConditions.Never));
                Fields.Add(new GbipDeviceField(String.Format("InficonIGuideWaitTime_{0}", i), String.Format("*PROG:{0}:WAITtime?", i), String.Format("*PROG:{0}:WAITtime %%", i), 550, GbipDeviceField.DeviceReadConditions.Never));
                Fields.Add(new GbipDeviceField(String.Format("InficonIGuideTrigger_{0}", i), String.Format("*PROG:{0}:TRIGGER?", i), String.Format("*PROG:{0}:TRIGGER %%", i), 550, GbipDeviceField.DeviceReadConditions.Never));
            }


            // The inclusive bound gives points 1 to 99, each read-only and read In_Cycle. For i =
            // 7, the field InficonIGuideLeakRate_Point_7 sends *MEAS:POINT 7?, with a space rather
            // than a colon before the number.
            for (int i = 1; i <= 99; i++)
            {
                Fields.Add(new GbipDeviceField("InficonIGuideLeakRate_Point_" + i.ToString(), "*MEAS:POINT " + i.ToString() + "?", "", 1000, GbipDeviceField.DeviceReadConditions.In_Cycle));
            }

            Fields.Add(new GbipDeviceField("InficonIGuideCurrentPoint", "*STATUS:PROG?", "", 50, GbipDeviceField.DeviceReadConditions.In_Cycle));
            // This field is write-only: its query is empty and it is marked Never.
            Fields.Add(new GbipDeviceField("InficonIGuideReset", "", "*PROG:ABORT", 500, GbipDeviceField.DeviceReadConditions.Never));

            Fields.Add(new GbipDeviceField("InficonSnifferZero", "*CONFIG:ZEROSniff?", "*CONFIG:ZEROSniff %%", 50, GbipDeviceField.DeviceReadConditions.In_Cycle));
            Fields.Add(new GbipDeviceField("InficonProbeButton", "*PROG:BUTT?", "*PROG:BUTT %%", 50, GbipDeviceField.DeviceReadConditions.In_Cycle));
            // The three identity queries are read-only and carry 5000, the largest value given to
            // any readable field here.
            Fields.Add(new GbipDeviceField("InficonSerialNumber", "*IDN:SER?", "", 5000));
            Fields.Add(new GbipDeviceField("InficonSoftwareVersion", "*IDN:VER?", "", 5000));
            Fields.Add(new GbipDeviceField("InficonName", "*IDN:DEVICE?", "", 5000));
            // Start and standby likewise have only a write form and are marked Never.
            Fields.Add(new GbipDeviceField("InficonStart", "", "*START", 5000, GbipDeviceField.DeviceReadConditions.Never));
            Fields.Add(new GbipDeviceField("InficonStandby", "", "*STANDBY", 5000, GbipDeviceField.DeviceReadConditions.Never));
            // The last four fields pair two level settings with two read-only status queries.
            Fields.Add(new GbipDeviceField("InficonSearchLevel", "*CONF:SEAR?", "*CONF:SEAR %%", 250));
            Fields.Add(new GbipDeviceField("InficonGasTriggerLevel", "*GAS:TRI?", "*GAS:TRI %%", 250));
            Fields.Add(new GbipDeviceField("InficonSearchLevelExceeded", "*STATUS:SEARCH?", "", 250));
            Fields.Add(new GbipDeviceField("InficonTriggerLevelExceeded", "*STATUS:TRIGGER?", "", 250));
        }
        #endregion
    }
}
