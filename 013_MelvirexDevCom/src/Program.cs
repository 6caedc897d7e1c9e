/*
 * Console program that builds a pool of 100 array-element tags, each printing its old and new
 * value when updated. It connects to the controller address from app settings, then reads the
 * whole pool every ten seconds and prints how long each read took.
 */
using System;
using System.Configuration;
using System.Diagnostics;
using System.Threading.Tasks;
using Melvirex.DevCom.Data;
using Melvirex.DevCom.Network;

namespace Melvirex.DevCom
{
    internal class Program
    {
        private static void Main(string[] args)
        {

            var previousValues = new Tag("Program:MainProgram.DataservForceWord02Out07")
            {
                DataType = DataType.Real
            };

            var tags = new TagPool
            {
                Name = "Test",
                Interval = TimeSpan.FromSeconds(5)
            };
            for (var i = 0; i < 100; i++)
            {
                var tag = new Tag($"Program:MainProgram.DSBrake.STREAM[{i}]");
                tags.Add(tag);
                tag.ValueUpdated += (changedTag, oldValue, newValue) =>
                {
                    Console.Out.WriteLine($"{changedTag} -> {oldValue} >> {newValue}");
                };
            }

            // The async lambda returns the polling task as poll's result, so a failed read faults
            // that inner task, which Main waits on, rather than a void delegate.
            Task<Task> poll = new Task<Task>(async () =>
            {
                TagController controller;
                DeviceConnection conn = new DeviceConnection() { Address = ConfigurationManager.AppSettings["ControllerAddress"] };
                // When the connection fails, the task prints a message and ends, and Main falls
                // through to its final loop.
                if (conn.Connect(50))
                {
                    controller = new TagController(conn);

                    Stopwatch stopwatch = new Stopwatch();
                    while (true)
                    {
                        stopwatch.Start();
                        controller.ReadTags(tags);
                        stopwatch.Stop();
                        Console.Out.WriteLine("Average Read Time (1000 tags): " + stopwatch.ElapsedMilliseconds);
                        // Reset makes each printed time cover one read only.
                        stopwatch.Reset();
                        await Task.Delay(10000);
                    }
                }
                Console.Out.WriteLine("NOT Connected!");
            });
            poll.Start();
            // Result returns once the async lambda first yields or ends; waiting on that inner
            // task blocks for the endless read loop and rethrows any read failure.
            poll.Result.GetAwaiter().GetResult();

            while (true) ;
        }
    }
}
