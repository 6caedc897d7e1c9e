/*
 * Replaces the inherited field list with this instrument's set: Never command fields sent only
 * through WriteTag, Always configuration and measurement reads at 500, and the live reading and
 * status at 200. Only InitializeFields is overridden; the port, the timer and the polling come
 * from the base classes.
 */
using System.Data;
using System.IO.Ports;

namespace CytaLio.Device
{
    public class InficonHLD6000 : InficonP3000
    {
        /// <summary>
        /// The body is empty; all setup happens through base(dataRow).
        /// </summary>
        public InficonHLD6000(DataRow dataRow) : base(dataRow) { }

        /// <summary>
        /// base.InitializeFields is not called, so none of the fields the parent class would add
        /// are present. Virtual dispatch runs this method wherever the base constructors call
        /// InitializeFields.
        /// </summary>
        protected override void InitializeFields()
        {
            // These Never fields have an empty query string, so they are never polled and are sent
            // only when WriteTag matches their tag.
            Fields.Add(new GbipDeviceField("InficonBeep", "", "*BEEP", 200, GbipDeviceField.DeviceReadConditions.Never));
            Fields.Add(new GbipDeviceField("InficonCalibration", "", "*CAL", 200, GbipDeviceField.DeviceReadConditions.Never));

            Fields.Add(new GbipDeviceField("InficonCalibrationStatus", "*STAT:CAL?", "", 500, GbipDeviceField.DeviceReadConditions.Always));

            // The configuration fields carry both a query string and a set string, so they are
            // polled and can also be queued for writing through WriteTag.
            Fields.Add(new GbipDeviceField("InficonAudio", "*Config:AUDIO?", "*Config:AUDIO %%", 500, GbipDeviceField.DeviceReadConditions.Always));
            Fields.Add(new GbipDeviceField("InficonBrightness", "*Config:BRIGHT?", "*Config:BRIGHT %%", 500, GbipDeviceField.DeviceReadConditions.Always));
            Fields.Add(new GbipDeviceField("InficonSnifferButton", "*Config:BUTSNIFFER?", "*Config:BUTSNIFFER %%", 500, GbipDeviceField.DeviceReadConditions.Always));
            Fields.Add(new GbipDeviceField("InficonGas", "*Config:GAS?", "*Config:GAS %%", 500, GbipDeviceField.DeviceReadConditions.Always));
            Fields.Add(new GbipDeviceField("InficonTrigger1", "*Config:TRIGGER1?", "*Config:TRIGGER1 %%", 500, GbipDeviceField.DeviceReadConditions.Always));
            Fields.Add(new GbipDeviceField("InficonTrigger2", "*Config:TRIGGER2?", "*Config:TRIGGER2 %%", 500, GbipDeviceField.DeviceReadConditions.Always));
            Fields.Add(new GbipDeviceField("InficonUnit", "*Config:UNIT?", "*Config:UNIT %%", 500, GbipDeviceField.DeviceReadConditions.Always));
            Fields.Add(new GbipDeviceField("InficonGas1Factor", "*Config:USERGASFAC1?", "*Config:USERGASFAC1 %%", 500, GbipDeviceField.DeviceReadConditions.Always));
            Fields.Add(new GbipDeviceField("InficonGas2Factor", "*Config:USERGASFAC2?", "*Config:USERGASFAC2 %%", 500, GbipDeviceField.DeviceReadConditions.Always));
            Fields.Add(new GbipDeviceField("InficonGas3Factor", "*Config:USERGASFAC3?", "*Config:USERGASFAC3 %%", 500, GbipDeviceField.DeviceReadConditions.Always));
            Fields.Add(new GbipDeviceField("InficonVolume", "*Config:VOLUME?", "*Config:VOLUME %%", 500, GbipDeviceField.DeviceReadConditions.Always));

            // The measurement fields have an empty third string, unlike the configuration fields
            // above.
            Fields.Add(new GbipDeviceField("InficonAccel", "*MEASURE:ACCEL?", "", 500, GbipDeviceField.DeviceReadConditions.Always));
            Fields.Add(new GbipDeviceField("InficonAcTrigger1", "*MEASURE:ACTTRIGger1?", "", 500, GbipDeviceField.DeviceReadConditions.Always));
            Fields.Add(new GbipDeviceField("InficonAcTrigger2", "*MEASURE:ACTTRIGger2?", "", 500, GbipDeviceField.DeviceReadConditions.Always));
            Fields.Add(new GbipDeviceField("InficonAnalogIn", "*MEASURE:ANALOGIN?", "", 500, GbipDeviceField.DeviceReadConditions.Always));
            Fields.Add(new GbipDeviceField("InficonAnalog1", "*MEASURE:ANALOGOUT1?", "", 500, GbipDeviceField.DeviceReadConditions.Always));
            Fields.Add(new GbipDeviceField("InficonAnalog2", "*MEASURE:ANALOGOUT2?", "", 500, GbipDeviceField.DeviceReadConditions.Always));
            Fields.Add(new GbipDeviceField("InficonDigitalIn", "*MEASURE:DIGITALIN?", "", 500, GbipDeviceField.DeviceReadConditions.Always));
            Fields.Add(new GbipDeviceField("InficonDigitalOut", "*MEASURE:DIGITALOUT?", "", 500, GbipDeviceField.DeviceReadConditions.Always));
            Fields.Add(new GbipDeviceField("InficonSValue", "*MEASURE:SVALUE?", "", 500, GbipDeviceField.DeviceReadConditions.Always));
            Fields.Add(new GbipDeviceField("InficonElectronicTemp", "*MEASURE:TEMP:E?", "", 500, GbipDeviceField.DeviceReadConditions.Always));
            Fields.Add(new GbipDeviceField("InficonLeakcTemp", "*MEASURE:TEMP:L?", "", 500, GbipDeviceField.DeviceReadConditions.Always));
            Fields.Add(new GbipDeviceField("InficonElectronicTemp", "*MEASURE:TEMP:E?", "", 500, GbipDeviceField.DeviceReadConditions.Always));

            // The live reading and status use 200, the same value InficonE3000 gives these fields,
            // while start and stop are Never fields reached only through WriteTag.
            Fields.Add(new GbipDeviceField("InficonLiveReading", "*READ?", "", 200, GbipDeviceField.DeviceReadConditions.Always));
            Fields.Add(new GbipDeviceField("InficonStart", "", "*START", 200, GbipDeviceField.DeviceReadConditions.Never));
            Fields.Add(new GbipDeviceField("InficonStop", "", "*STOP", 200, GbipDeviceField.DeviceReadConditions.Never));
            Fields.Add(new GbipDeviceField("InficonStatus", "*STATUS?", "", 200, GbipDeviceField.DeviceReadConditions.Always));
        }
    }
}
