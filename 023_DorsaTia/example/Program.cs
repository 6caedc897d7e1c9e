// Loads a registry folder (System.xml, SystemGroup.xml, ... as the dashboard keeps them), lets each station poll its
// engine for a while and reports what came back: online state, engine version, table definitions.
using System;
using System.IO;
using System.Linq;
using System.Threading;
using DorsaTia;

namespace DorsaTiaExample
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            if (args.Length < 1)
            {
                Console.WriteLine("usage: DorsaTiaExample <registry folder> [seconds, default 5]");
                return 1;
            }
            string folder = Path.GetFullPath(args[0]).TrimEnd('/', '\\') + Path.DirectorySeparatorChar;
            int seconds = args.Length > 1 ? int.Parse(args[1]) : 5;

            DorsaTia.DorsaTia hood = DorsaTia.DorsaTia.GetInstance();
            hood.ReloadNeighborhood(folder);
            foreach (DataservSystem sys in hood.Systems)
            {
                Console.WriteLine($"{sys.Display}: {sys.HostToRead}:{sys.ListenPort} ({sys.Generation})");
                sys.OnlineStateChanged += (s, e) => Console.WriteLine($"{sys.Display}: {(e.NewState ? "online" : "offline")}, engine {sys.AssemblyVersion}");
            }
            Thread.Sleep(seconds * 1000);

            foreach (DataservSystem sys in hood.Systems)
            {
                string tables = sys.Tables == null ? "none" : string.Join(", ", sys.Tables.Cast<AlveZa.FenbeTro.Table>().Select(t => t.Name));
                Console.WriteLine($"{sys.Display}: {(sys.Online ? "online" : "offline")}, tables: {tables}");
            }
            return 0;
        }
    }
}
