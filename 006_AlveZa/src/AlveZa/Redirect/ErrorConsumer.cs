/*
 * Keeps one process-wide list of listeners and forwards each consumed DirectedError to every
 * subscriber, in the order they subscribed.
 */
using System;
using System.Collections.Generic;

namespace AlveZa.Redirect
{
    public static class ErrorConsumer
    {
        private static List<IRedirectListener> Listeners { get; set; } = new List<IRedirectListener>();

        public static void Subscribe(IRedirectListener listener)
        {
            // A repeated subscription is ignored, so each listener gets a given error only once.
            if (!Listeners.Contains(listener))
                Listeners.Add(listener);
        }

        public static void UnSubscribe(IRedirectListener listener)
        {
            if (Listeners.Contains(listener))
                Listeners.Remove(listener);
        }

        public static void Consume(DirectedError error)
        {
            // A listener that subscribes or unsubscribes inside its handler changes the list
            // during ForEach, which makes ForEach throw InvalidOperationException.
            Listeners.ForEach(listener =>
            {
                listener.DirectedErrorReceived(error);
            });
        }
    }
}
