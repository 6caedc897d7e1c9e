using System;

namespace MeldeNor.Capture.Model
{
    public class CaptureValue
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="CaptureValue"/> class.
        /// </summary>
        /// <param name="name">The name.</param>
        /// <param name="value">The value.</param>
        /// <param name="parent">The parent.</param>
        public CaptureValue(string name, string value, CaptureFrame parent) 
        {
            Name = name;
            Value = value;
            Parent = parent;
            // Time is copied from the parent at construction, so it does not follow later changes
            // to the parent's Time.
            Time = Parent.Time;
        }

        public string Name { get; set; }
        public string Value { get; set; }
        public DateTime Time { get; set; }
        public CaptureFrame Parent { get; set; }

        /// <summary>
        /// Gets the value.
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <returns></returns>
        public T GetValue<T>() where T : class
        {
            // The result is null when the converted value is not a T, because of the as cast.
            return Convert.ChangeType(Value, typeof(T)) as T;
        }
    }
} 
