/*
 * Carries the register that was just read, and the device that read it, to RegisterUpdatedHandler
 * subscribers.
 */
using System;

namespace CytaLio.Transport.Modbus
{
    public class RegisterUpdatedArgs : EventArgs
    {
        public ModbusRegister Register { get; }
        public ModbusDevice Parent { get; }

        public RegisterUpdatedArgs(ModbusRegister register, ModbusDevice parent)
        {
            Register = register;
            Parent = parent;
        }
    }
}
