/*
 * Adapts an OpenNETCF serial port to the Modbus stream-resource interface. Read polls in 10 ms
 * steps until the requested byte count is buffered, then runs the port read on a worker task and
 * blocks for its result. Timeouts live in this object rather than on the port, with defaults of
 * 3000 ms for reads and 300 ms for writes.
 */
using System;
using System.Threading.Tasks;
using Microsoft.VisualBasic;
using OpenNETCF.IO.Ports;

namespace CytaLio
{
    public class Beltador_OpenNETCF_StreamResource : Modbus.IO.IStreamResource,IDisposable
    {
        public SerialPort SP;
        public Beltador_OpenNETCF_StreamResource(SerialPort port)
        {
            SP = port;
        }
        public void DiscardInBuffer()
        {
            this.SP.DiscardInBuffer();
        }
        public int InfiniteTimeout
        {
            get { return 0; }
        }
       
        public int Read(byte[] buffer, int offset, int count)
        {
            // Wait for the required number of bytes to be available
            long StartTicks = DateAndTime.Now.Ticks;
            while (this.SP.BytesToRead < count)
            {
                System.Threading.Thread.Sleep(10);
                // Ticks are 100 ns each, so dividing by 10000 gives milliseconds. For example,
                // 30,000,000 ticks is 3000 ms, which equals but does not exceed the default
                // timeout, so polling goes on for another round.
                if ((DateAndTime.Now.Ticks - StartTicks) / 10000L > this.ReadTimeout)
                {
                    throw new TimeoutException("COMM Port Timeout");
                }
            }

            int readCount = ReadFromPort(buffer, offset, count);
            if (buffer.Length == 0)
            {
                throw new TimeoutException("COMM Port Timeout");
            }
            return readCount;
        }

        private int ReadFromPort(byte[] buffer, int offset, int count)
        {
            System.Threading.CancellationTokenSource cts = new System.Threading.CancellationTokenSource();
            // The token is handed to Task.Run, and .Result holds the calling thread until the port
            // read returns.
            cts.CancelAfter(this.ReadTimeout);
            return Task.Run(
                () => this.SP.Read(buffer, offset, count), cts.Token).Result;
        }

        public void Write(byte[] buffer, int offset, int count)
        {
            // When the port is closed, the write is skipped silently and no exception is raised.
            if (this.SP.IsOpen)
            {
                this.SP.Write(buffer, offset, count);
            }
        }
        public int ReadTimeout { get; set; } = 3000;
        public int WriteTimeout { get; set; } = 300;


        #region IDisposable Support
        private bool disposedValue = false;

        protected virtual void Dispose(bool disposing)
        {
            if (!this.disposedValue)
            {
                if (disposing)
                {
                    this.SP.Dispose();
                    SP = null;
                }
             
            }
            this.disposedValue = true;
        }

        // This code added to correctly implement the disposable pattern.
         public void Dispose()
        {
            // Do not change this code. Put cleanup code in Dispose(bool disposing) above.
            Dispose(true);
            GC.SuppressFinalize(this);
        }
        #endregion

    }
}
