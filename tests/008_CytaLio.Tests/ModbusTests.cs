/*
 * Drives Flowmeter polling and ModbusDevice and ModbusRegister reads and writes against a
 * ModbusSlave on loopback. An RTU master over TCP stands in for the serial line. Each test creates
 * and disposes its own slave. The addresses map differently for the two parts. Flowmeter register
 * 40039 reads Holding[38] and coil 3 reads Coils[2], while ModbusRegister 40011 reads Holding[11]
 * and coil 3 reads Coils[3].
 */
using System.Collections.Concurrent;
using System.Data;
using System.IO.Ports;
using System.Linq;
using System.Net.Sockets;
using System.Threading;
using CytaLio.Transport;
using CytaLio.Transport.Modbus;
using Modbus.Device;
using Xunit;

namespace CytaLio.Tests
{
    public class ModbusTests
    {
        [Fact]
        public void FlowmeterPollReadsValuesAndSendsQueuedWrites()
        {
            using (var slave = new ModbusSlave())
            {
                var table = new DataTable();
                foreach (var column in new[] {"Display", "NodeAddress", "CommPort", "BaudRate", "StopBits", "DataBits", "Parity", "TagPrefix", "Fluid"})
                    table.Columns.Add(column, typeof(object));
                // Values fill the columns in the order added above. Fluid is left as DBNull.
                var meter = new Flowmeter(table.Rows.Add("FM1", 1, 3, Flowmeter.FlowmeterBaudRates.BAUD_38400, StopBits.One, 8, Parity.None, "FM1_", System.DBNull.Value));
                var meters = new FlowmeterCollection();
                meters.Add(meter);
                // Replacing MTU sends the meter's traffic to the slave, so no serial port is
                // opened.
                meter.MTU = ModbusSerialMaster.CreateRtu(new TcpClient("127.0.0.1", slave.Port));
                slave.SetFloat(slave.Holding, 246, 12.5f); // 20247 Mass Flow Rate
                slave.Holding[38] = 75;                    // 40039 Mass Flow Unit
                slave.Coils[2] = true;                     // coil 3 Reset Totalizers
                slave.Inputs[67] = true;                   // 10068 Zero Calibration In Progress
                // Queued writes are sent during the poll. Density is expected to land in
                // Holding[248] and the zero calibration in Coils[4].
                meter.Registers.First(r => r.Display == "Density").QueueWrite(7);
                meter.Coils.First(c => c.Display == "Perform Zero Calibration").QueueWrite(true);
                var updated = new ManualResetEventSlim();
                meters.FlowmetersUpdated += (sender, e) => updated.Set();
                // The poll runs every 20, and the test waits up to ten seconds for the first
                // FlowmetersUpdated. It shuts down before asserting, so no later poll changes the
                // values.
                meters.StartReadTimer(20);
                Assert.True(updated.Wait(10000));
                meters.ShutdownAll();
                Assert.Equal(12.5f, meter.Registers.First(r => r.Display == "Mass Flow Rate").DisplayValue);
                // Unit code 75 is expected to be shown as "Kilograms/hour".
                Assert.Equal("Kilograms/hour", meter.Registers.First(r => r.Display == "Mass Flow Unit").DisplayValue);
                Assert.True(meter.Coils.First(c => c.Display == "Reset Totalizers").Value);
                Assert.Equal(true, meter.Inputs.Single().Value);
                Assert.Equal(7, slave.Holding[248]);
                Assert.True(slave.Coils[4]);
            }
        }

        [Fact]
        public void DevicePollsItsRegistersOverThePooledConnection()
        {
            using (var slave = new ModbusSlave())
            {
                // The key is host and port joined with no separator. The connection built next is
                // discarded and fetched back from ConnectionPool by this key, so it must register
                // itself under it.
                var key = "127.0.0.1" + slave.Port;
                new ModbusConnection(1, "127.0.0.1", slave.Port);
                slave.SetFloat(slave.Holding, 11, 3.25f);
                slave.Input[5] = 42;
                slave.Coils[3] = true;
                slave.Inputs[4] = true;
                var device = new ModbusDevice("Dev", "DEV_", key);
                foreach (var register in new[] {new ModbusRegister("Flow", 40011, typeof(float)), new ModbusRegister("Count", 30005, typeof(ushort)), new ModbusRegister("Valve", 3, typeof(bool)), new ModbusRegister("Door", 10004, typeof(bool))})
                {
                    register.ReadInterval = 1000;
                    device.Registers.Add(register);
                }

                var read = new ConcurrentDictionary<string, object>();
                // Each read is stored by register name, so the wait below ends once all four
                // registers, one of each kind, have reported.
                device.RegisterUpdatedHandler += (sender, e) => read[((RegisterUpdatedArgs) e).Register.Name] = ((RegisterUpdatedArgs) e).Register.CachedValue;
                // Setting Connection is what starts polling, and the reads arrive afterwards.
                device.Connection = ConnectionPool.GetConnection(key);
                Assert.True(SpinWait.SpinUntil(() => read.Count == 4, 10000));
                device.Dispose();
                Assert.Equal(3.25f, read["Flow"]);
                // The value keeps the register's declared type, ushort, not int.
                Assert.Equal((ushort) 42, read["Count"]);
                Assert.Equal(true, read["Valve"]);
                Assert.Equal(true, read["Door"]);
            }
        }

        [Fact]
        public void DeviceReadsARegisterOncePerReadInterval()
        {
            using (var slave = new ModbusSlave())
            {
                var key = "127.0.0.1" + slave.Port;
                new ModbusConnection(1, "127.0.0.1", slave.Port);
                var device = new ModbusDevice("Dev", "DEV_", key);
                device.Registers.Add(new ModbusRegister("Count", 30005, typeof(ushort)) {ReadInterval = 1000});
                var reads = 0;
                device.RegisterUpdatedHandler += (sender, e) => Interlocked.Increment(ref reads);
                device.Connection = ConnectionPool.GetConnection(key);
                Assert.True(SpinWait.SpinUntil(() => reads > 0, 10000));
                // The half-second pause sits inside the 1000 ms ReadInterval, so exactly one read
                // must have happened.
                Thread.Sleep(500);
                device.Dispose();
                Assert.Equal(1, reads);
            }
        }

        [Fact]
        public void RegisterWritesConvertValuesToRegistersAndCoils()
        {
            using (var slave = new ModbusSlave())
            {
                var connection = new ModbusConnection(1, "127.0.0.1", slave.Port);
                var flow = new ModbusRegister("Flow", 40021, typeof(float));
                flow.Write(connection, 6.5f);
                Assert.Equal(6.5f, flow.Read(connection));
                // The string "True" is converted to a coil write on Coils[7].
                new ModbusRegister("Valve", 7, typeof(bool)).Write(connection, "True");
                Assert.True(slave.Coils[7]);
            }
        }

        [Fact]
        public void ByteIntAndStringRegistersWriteAndReadBack()
        {
            using (var slave = new ModbusSlave())
            {
                var connection = new ModbusConnection(1, "127.0.0.1", slave.Port);
                var level = new ModbusRegister("Level", 40031, typeof(byte));
                level.Write(connection, (byte) 200);
                // A byte register holds its value in one holding register.
                Assert.Equal(200, slave.Holding[31]);
                Assert.Equal((byte) 200, level.Read(connection));
                var count = new ModbusRegister("Count", 40041, typeof(int));
                // -70000 does not fit in 16 bits, so this checks that the int survives a write and
                // read back in full.
                count.Write(connection, -70000);
                Assert.Equal(-70000, count.Read(connection));
                var code = new ModbusRegister("Code", 40051, typeof(string));
                code.Write(connection, "OK");
                Assert.Equal("OK", code.Read(connection));
            }
        }
    }
}
