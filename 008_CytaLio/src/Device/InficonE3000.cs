/*
 * Defines the field list for one instrument type on top of the shared serial polling base; the
 * constructor only forwards the DataRow, and the base constructor calls InitializeFields before
 * opening the port. The fields fall into status reads polled at all times, program reads polled
 * only in cycle, per-program and command fields that are never polled and reach the device only
 * through WriteTag, and 99 measurement-point reads gated by the current-point field.
 */
using System.Data;
using AlveZa;
using AlveZa.Global;

namespace CytaLio.Device
{
    public class InficonE3000 : AbstractGbipDevice
    {
        /// <summary>
        /// The body is empty because port setup, field creation and the start of polling all happen
        /// in the base constructor.
        /// </summary>
        public InficonE3000(DataRow dataRow)
            : base(dataRow)
        {
            
        }

        /// <summary>
        /// Runs from the base constructor before this class's constructor body, so it must not
        /// depend on state set there. Fields are added in the order EnqueueMessages later walks
        /// them.
        /// </summary>
        protected override void InitializeFields()
        {
            // Always fields are polled whenever they are due, whether or not the device is in
            // cycle.
            this.Fields.Add(new GbipDeviceField("InficonLiveReading", "*READ?", "", 200,GbipDeviceField.DeviceReadConditions.Always));
            this.Fields.Add(new GbipDeviceField("InficonStatus", "*STATUS?", "", 200, GbipDeviceField.DeviceReadConditions.Always));
            this.Fields.Add(new GbipDeviceField("InficonStatus_LeakGas", "*STATUS:LEAK:Gas?", "", 1000, GbipDeviceField.DeviceReadConditions.Always));
            this.Fields.Add(new GbipDeviceField("InficonStatus_LeakNominal", "*STATUS:LEAK:LRN?", "", 1000, GbipDeviceField.DeviceReadConditions.Always));
            this.Fields.Add(new GbipDeviceField("InficonStatus_LeakEffective", "*STATUS:LEAK:LRE?", "", 1000, GbipDeviceField.DeviceReadConditions.Always));
            this.Fields.Add(new GbipDeviceField("InficonStatus_ZeroStatus", "*CONFIG:ZERO?", "*CONFIG:ZERO %%", 1000, GbipDeviceField.DeviceReadConditions.Always));
            this.Fields.Add(new GbipDeviceField("InficonStatus_ZeroTime", "*CONFIG:ZEROTIME?", "*CONFIG:ZEROTIME %%", 1000, GbipDeviceField.DeviceReadConditions.Always));
            this.Fields.Add(new GbipDeviceField("InficonCurrentFlow", "*MEAS:FLOW?", "", 2000, GbipDeviceField.DeviceReadConditions.Always));
            this.Fields.Add(new GbipDeviceField("InficonErrorStatus", "*STAT:ERR?", "", 3000, GbipDeviceField.DeviceReadConditions.Always));

            // In_Cycle fields are polled only while InCycle is set.
            this.Fields.Add(new GbipDeviceField("InficonIGuideGlobalLevel", "*MEAS:GLOBAL?", "*MEAS:GLOBAL %%", 220, GbipDeviceField.DeviceReadConditions.In_Cycle));
            this.Fields.Add(new GbipDeviceField("InficonIGuideProgramSet", "*CONF:PROG?", "*CONF:PROG %%", 220, GbipDeviceField.DeviceReadConditions.In_Cycle));
            // Never fields are skipped by EnqueueMessages and reach the device only when WriteTag
            // matches their tag name.
            this.Fields.Add(new GbipDeviceField("InficonIGuideProgramNumber", "*PROG:ENAB?", "*PROG:ENAB ON", 200, GbipDeviceField.DeviceReadConditions.Never));
            this.Fields.Add(new GbipDeviceField("InficonIGuideProgramName", "*PROG:NAME?", "*PROG:NAME %%", 400, GbipDeviceField.DeviceReadConditions.In_Cycle));
            this.Fields.Add(new GbipDeviceField("InficonIGuideGas", "*PROG:GAS?", "*PROG:GAS %%", 1000, GbipDeviceField.DeviceReadConditions.In_Cycle));
            this.Fields.Add(new GbipDeviceField("InficonIGuideGasNumber", "*PROG:NR?", "*PROG:NR %%", 100, GbipDeviceField.DeviceReadConditions.In_Cycle));
            this.Fields.Add(new GbipDeviceField("InficonIGuideSniffPoints", "*PROG:POINTS?", "*PROG:POINTS %%", 50, GbipDeviceField.DeviceReadConditions.In_Cycle));
            this.Fields.Add(new GbipDeviceField("InficonIGuideMeasureTime", "*PROG:MEAStime?", "*PROG:MEAStime %%", 200, GbipDeviceField.DeviceReadConditions.In_Cycle));
            this.Fields.Add(new GbipDeviceField("InficonIGuideWaitTime", "*PROG:WAITtime?", "*PROG:WAITtime %%", 200, GbipDeviceField.DeviceReadConditions.In_Cycle));
            this.Fields.Add(new GbipDeviceField("InficonIGuideGlobalTrigger", "*PROG:TRIGGER?", "*PROG:TRIGGER %%", 200, GbipDeviceField.DeviceReadConditions.In_Cycle));

            // Adds eight Never fields for each i from 1 to 19, 152 in all; for i = 3 the gas field
            // is named InficonIGuideGas_3 with query "*PROG:3:GAS?".
            for (int i = 1; i < 20; i++)
            {
                this.Fields.Add(new GbipDeviceField("InficonIGuideProgramNumber" + "_" + i.ToString(), "*PROG:" + i.ToString() + ":ENAB?", "*PROG:" + i.ToString() + ":ENAB ON", 550, GbipDeviceField.DeviceReadConditions.Never));
                this.Fields.Add(new GbipDeviceField("InficonIGuideProgramName" + "_" + i.ToString(), "*PROG:" + i.ToString() + ":NAME?", "*PROG:" + i.ToString() + ":NAME %%", 550, GbipDeviceField.DeviceReadConditions.Never));
                this.Fields.Add(new GbipDeviceField("InficonIGuideGas" + "_" + i.ToString(), "*PROG:" + i.ToString() + ":GAS?", "*PROG:" + i.ToString() + ":GAS %%", 550, GbipDeviceField.DeviceReadConditions.Never));
                this.Fields.Add(new GbipDeviceField("InficonIGuideGasNumber" + "_" + i.ToString(), "*PROG:" + i.ToString() + ":NR?", "*PROG:" + i.ToString() + ":NR %%", 550, GbipDeviceField.DeviceReadConditions.Never));
                this.Fields.Add(new GbipDeviceField("InficonIGuideSniffPoints" + "_" + i.ToString(), "*PROG:" + i.ToString() + ":POINTS?", "*PROG:" + i.ToString() + ":POINTS %%", 550, GbipDeviceField.DeviceReadConditions.Never));
                this.Fields.Add(new GbipDeviceField("InficonIGuideMeasureTime" + "_" + i.ToString(), "*PROG:" + i.ToString() + ":MEAStime?", "*PROG:" + i.ToString() + ":MEAStime %%", 550, GbipDeviceField.DeviceReadConditions.Never));
                this.Fields.Add(new GbipDeviceField("InficonIGuideWaitTime" + "_" + i.ToString(), "*PROG:" + i.ToString() + ":WAITtime?", "*PROG:" + i.ToString() + ":WAITtime %%", 550, GbipDeviceField.DeviceReadConditions.Never));
                this.Fields.Add(new GbipDeviceField("InficonIGuideTrigger" + "_" + i.ToString(), "*PROG:" + i.ToString() + ":TRIGGER?", "*PROG:" + i.ToString() + ":TRIGGER %%", 550, GbipDeviceField.DeviceReadConditions.Never));
            }

            // The query must stay "*MEAS:POINT " plus the number plus "?", because EnqueueMessages
            // strips those parts and parses the rest, so "*MEAS:POINT 12?" gives 12. A parse
            // failure is logged and the gate is skipped for that field.
            for (int i = 1; i <= 99; i++)
            {
                this.Fields.Add(new GbipDeviceField("InficonIGuideLeakRate_Point_" + i.ToString(), "*MEAS:POINT " + i.ToString() + "?", "", 1000, GbipDeviceField.DeviceReadConditions.In_Cycle));
            }

            // EnqueueMessages looks this field up by this exact name and reads points up to its
            // value plus one, so renaming it breaks that gate.
            this.Fields.Add(new GbipDeviceField("InficonIGuideCurrentPoint", "*STATUS:PROG?", "", 50, GbipDeviceField.DeviceReadConditions.In_Cycle));
            // An empty query string works here because the field is Never polled and is used only
            // through WriteTag.
            this.Fields.Add(new GbipDeviceField("InficonIGuideReset", "", "*PROG:ABORT", 500, GbipDeviceField.DeviceReadConditions.Never));

            this.Fields.Add(new GbipDeviceField("InficonSerialNumber", "*IDN:SER?", "", 5000,GbipDeviceField.DeviceReadConditions.Always));
            this.Fields.Add(new GbipDeviceField("InficonSoftwareVersion", "*IDN:VER?", "", 5000,GbipDeviceField.DeviceReadConditions.Always));
            this.Fields.Add(new GbipDeviceField("InficonName", "*IDN:DEVICE?", "", 5000, GbipDeviceField.DeviceReadConditions.Always));

            this.Fields.Add(new GbipDeviceField("InficonStart", "", "*START", 5000, GbipDeviceField.DeviceReadConditions.Never));
            this.Fields.Add(new GbipDeviceField("InficonStandby", "", "*STANDBY", 5000, GbipDeviceField.DeviceReadConditions.Never));
            this.Fields.Add(new GbipDeviceField("InficonSearchLevel", "*CONF:SEAR?", "*CONF:SEAR %%", 250, GbipDeviceField.DeviceReadConditions.Always));
            this.Fields.Add(new GbipDeviceField("InficonGasTriggerLevel", "*GAS:TRI?", "*GAS:TRI %%", 250, GbipDeviceField.DeviceReadConditions.Always));
            this.Fields.Add(new GbipDeviceField("InficonSearchLevelExceeded", "*STATUS:SEARCH?", "", 250, GbipDeviceField.DeviceReadConditions.Always));
            this.Fields.Add(new GbipDeviceField("InficonTriggerLevelExceeded", "*STATUS:TRIGGER?", "", 250, GbipDeviceField.DeviceReadConditions.Always));
        }
    }
}
