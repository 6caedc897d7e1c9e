using AlveZa.Components.Communications;
using System;
using System.Collections.Generic;
using System.Linq;

namespace LanvoVo
{
    /// <summary>
    /// Pairs an incoming comms request with its cycle, creation time and GUID so an operator answer
    /// can be routed back.
    /// </summary>
    public class PromptRequest
    {

        /// <summary>
        /// Answer and User stay null until the prompt is answered.
        /// </summary>
        public object Answer { get; set; }
        public object User { get; set; }

        /// <summary>
        /// Create the dictionary that tracks keys and values sent with the original comms request.
        /// </summary>
        public Dictionary<string, PromptRequestDictionaryValue> Values = new Dictionary<string, PromptRequestDictionaryValue>();

        /// <summary>
        /// The original full comms request that the prompt came from.
        /// </summary>
        public Request OriginalRequest { get; set; }

        /// <summary>
        /// The cycle the prompt belongs to.
        /// </summary>
        public Cycle Cycle { get; set; }

        /// <summary>
        /// Get the date the prompt original came into existance.
        /// </summary>
        public DateTime InceptionDate { get; set; }

        /// <summary>
        /// Get the GUID of the prompt request.
        /// </summary>
        public Guid GUID { get; set; }

        /// <summary>
        ///  Create a new prompt request objet.
        /// </summary>
        /// <param name="newRequest"> The original comms request</param>
        /// <param name="newCycle">The cycle this prompt is associated with.</param>
        /// <param name="newDate">The inceptiondate</param>
        /// <param name="newGUID">The GUID</param>
        public PromptRequest(Request newRequest, Cycle newCycle, DateTime newDate, Guid newGUID)
        {
            OriginalRequest = newRequest;
            this.Cycle = newCycle;
            this.InceptionDate = newDate;
            // The GUID is supplied by the caller and is what PromptRequestCollection looks
            // requests up by.
            this.GUID = newGUID;
        }
    }

    public class PromptRequestDictionaryValue
    {
        /// <summary>
        /// A value to store along with the prompt request.
        /// </summary>
        public string Value;

        /// <summary>
        /// A dictionary value to be used to store values sent to the prompt request.
        /// Example: A prompt request is created with extra values sent to be supplied
        /// during the prompt.  These values can be contained here.
        /// </summary>
        /// <param name="value"></param>
        public PromptRequestDictionaryValue(string value)
        {
            this.Value = value;
        }
    }
}
