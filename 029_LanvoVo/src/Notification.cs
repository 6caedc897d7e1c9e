using System;

namespace LanvoVo
{
    /// <summary>
    /// Represents a notification with a message, start time, and start status.
    /// </summary>
    public class Notification
    {

        /// <summary>
        /// Represents the date and time when the process was started.
        /// </summary>
        public DateTime DateStarted { get; set; } = DateTime.Now;

        /// <summary>
        /// Represents a notification object that stores a message.
        /// </summary>
        /// <param name="sPrompt">The message associated with the notification.</param>
        public Notification(string sPrompt)
        {
            Message = sPrompt;
        }
        /// <summary>
        /// Retrieves or sets the message associated with the notification.
        /// </summary>
        /// <remarks>
        /// This property can be both retrieved and modified.
        /// </remarks>
        /// <returns>
        /// The message associated with the notification.
        /// </returns>
        public string Message { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether the notification has started.
        /// </summary>
        /// <value>
        ///   <c>true</c> if the notification has started; otherwise, <c>false</c>.
        /// </value>
        public bool Started { get; set; }

        /// <summary>
        /// Returns a hash code for this instance of the Notification class, based on the Message property.
        /// </summary>
        /// <returns>A hash code for this instance.</returns>
        public override int GetHashCode()
        {
            // Message must not be null once the object is hashed or compared, because both
            // GetHashCode and Equals call through it.
            return Message.GetHashCode();
        }

        /// <summary>
        /// Overrides the default Equals method to compare two Notification objects based on their Message property.
        /// </summary>
        /// <param name="obj">The object to compare with.</param>
        /// <returns>True if the Message property of the two objects is equal, false otherwise.</returns>
        public override bool Equals(object obj)
        {
            // If parameter is null return false.
            if (obj == null || GetType() != obj.GetType())
            {
                return false;
            }

            Notification other = obj as Notification;

            // Equality ignores DateStarted and Started, so two notifications with the same text
            // collide as one key in a set or dictionary.
            return other != null && other.Message.Equals(Message);
        }
    }
}
