/*
 * Runs an action repeatedly on the thread pool, pausing a fixed period before each run.
 */
using System;
using System.Threading;
using System.Threading.Tasks;

namespace DataservAnalytics {
    internal static class PeriodicTask {
        public static async Task Run(Action action, TimeSpan period, CancellationToken cancellationToken) {
            while (!cancellationToken.IsCancellationRequested) {
                // The first run comes one full period after start; cancelling during the delay
                // throws out of the loop rather than reaching the catch.
                await Task.Delay(period, cancellationToken);

                try {
                    if (!cancellationToken.IsCancellationRequested) {
                        action();
                    }
                }
                catch { }
            }
        }

        public static void Run(Action action, TimeSpan period) {
            // The default token is never cancelled, so this loop lasts for the life of the
            // process.
            _ = Task.Run(() 
                    => RunLoop(action, period, default)
                );

            static Task RunLoop(Action action, TimeSpan period, CancellationToken cancellationToken) {
                return Run(action, period, cancellationToken);
            }
        }
    }
}
