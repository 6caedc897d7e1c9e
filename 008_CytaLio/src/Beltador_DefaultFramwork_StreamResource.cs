/*
 * Adapts a System.IO.Ports serial port to the Modbus stream-resource interface by passing reads,
 * writes, buffer discards and both timeouts straight through to the wrapped port. Disposing the
 * adapter disposes that port and clears the field.
 */
using System;
using System.IO.Ports;

namespace CytaLio
{
    public class Beltador_DefaultFramwork_StreamResource : Modbus.IO.IStreamResource, IDisposable
    {
        public SerialPort SP;
        public Beltador_DefaultFramwork_StreamResource(SerialPort port)
        {
            SP = port;
        }
        public void DiscardInBuffer()
        {
            SP.DiscardInBuffer();
        }
        /// <summary>
        /// This is fixed at 0 rather than taken from the port.
        /// </summary>
        public int InfiniteTimeout
        {
          get { return 0; }
        }
        public int Read(byte[] buffer, int offset, int count)
        {
            return SP.Read(buffer,offset,count);        
        }
        /// <summary>
        /// Both timeouts are read from and stored on the port itself, so setting them here changes
        /// the shared SerialPort object.
        /// </summary>
        public int ReadTimeout { get { return SP.ReadTimeout; } set { SP.ReadTimeout = value; } }
        public void Write(byte[] buffer, int offset, int count)
        {
            SP.Write(buffer,offset,count);
        }
        public int WriteTimeout { get { return SP.WriteTimeout; } set { SP.WriteTimeout = value; } }
        #region IDisposable Support
        private bool disposedValue = false;

        /// <summary>
        /// The flag turns repeat calls into no-ops, and the port is released only when disposing is
        /// true. The null-conditional call copes with a port that was never assigned.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!this.disposedValue)
            {
                if (disposing)
                {
                    SP?.Dispose();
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
