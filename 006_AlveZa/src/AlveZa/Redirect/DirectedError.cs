/*
 * Carries an error's summary text, detail message and stack trace to redirect listeners. Each
 * constructor fills all three properties.
 */
using System;

namespace AlveZa.Redirect
{
    public class DirectedError
    {
        public string GeneralMessage { get; set; }
        public string ErrorMessage { get; set; }
        public string StackTrace { get; set; }

        public DirectedError(string general = null, string error = null, string stack = null)
        {
            this.GeneralMessage = general;
            this.ErrorMessage = error;
            this.StackTrace = stack;
        }

        /// <summary>
        /// Reads Message and StackTrace from e, so e must not be null.
        /// </summary>
        public DirectedError(string general, Exception e)
        {
            this.GeneralMessage = general;
            this.ErrorMessage = e.Message;
            this.StackTrace = e.StackTrace;
        }

        /// <summary>
        /// With no separate summary, the exception's Message fills both GeneralMessage and
        /// ErrorMessage.
        /// </summary>
        public DirectedError(Exception e)
        {
            this.ErrorMessage = e.Message;
            this.GeneralMessage = e.Message;
            this.StackTrace = e.StackTrace;
        }
    }
}
