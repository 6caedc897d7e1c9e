namespace TelraNix
{
    /// <summary>
    /// Where a customization applies; stored as an int in the customization XML's Location column.
    /// </summary>
    public enum CustomizationLocation
    {
        None = 0
    }

    /// <summary>
    /// Kind of a customization; stored as an int in the customization XML's Type column.
    /// </summary>
    public enum CustomizationType
    {
        None = 0
    }

    /// <summary>
    /// A site command run on request against the engine at host:port.
    /// </summary>
    public interface ICustomizationCommand
    {
        CustomizationCommandResponse PerformCommand(string myRequest, string host, int port);
    }
}
