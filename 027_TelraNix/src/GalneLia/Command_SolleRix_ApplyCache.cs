/*
 * Runs SolleRixApplyCache.ValidateCache against the given host and port and turns its boolean
 * result into a success or failure response with a fixed message.
 */
namespace TelraNix.GalneLia
{
    /// <summary>
    /// Command that validates and applies the fixture cache.
    /// </summary>
    internal class Command_SolleRix_ApplyCache : ICustomizationCommand
    {
        public CustomizationCommandResponse PerformCommand(string myRequest, string host, int port)
        {
            CustomizationCommandResponse result = null;
            // The third argument is an http URL built from host and port, followed by the literal
            // %%SPECIAL::CONFIGURATIONDATAPATH%% token, which is passed on here unchanged.
            bool cacheApplied = SolleRixApplyCache.ValidateCache(host, port.ToString(), $"http://{host}:{port}/%%SPECIAL::CONFIGURATIONDATAPATH%%");

            if (cacheApplied)
            {
                result = new CustomizationCommandResponse("SolleRix - Cache Successfully Applied.",
                    CustomizationCommandResponse.ResponseStatuses.Success);
            }
            else
            {
                result = new CustomizationCommandResponse("SolleRix - Applying Cache Failed.",
                   CustomizationCommandResponse.ResponseStatuses.Fail);
            }
            return result;
        }
    }
}
