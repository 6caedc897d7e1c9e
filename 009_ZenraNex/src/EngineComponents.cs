// Engine components that EngineContext names and that live in the engine, which is not in the
// repository: only what the plug-in host uses of them.
using System.Collections.ObjectModel;

namespace AlveZa.Components.Communications
{
    /// <summary>The clients connected to the engine.</summary>
    public class ClientCollection : Collection<UserConnection> { }

    /// <summary>The requests the engine has received.</summary>
    public class RequestCollection : Collection<Request> { }

    /// <summary>The engine's HTTP listener; plug-ins call the engine back on localhost at Port.</summary>
    public class Listener
    {
        public int Port { get; set; }
    }

    /// <summary>The engine's FTP server.</summary>
    public class FTPServer { }
}

namespace MeldeNor.Performance
{
    /// <summary>The engine's performance monitor.</summary>
    public class PerformanceMonitor { }
}
