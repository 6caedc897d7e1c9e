// A plain stand-in for the engine (the DSE/Beltador/Dataserv engine): the real one is a server that commands PLCs and
// is not rebuilt here. This one serves, on 127.0.0.1, the requests the project's clients send, in the forms they read,
// from a data folder: files in it, tags held in memory from its Tag.xml/TagGroup.xml, tables as XML files named by
// its Table.xml. Every command is logged to the console.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Web.Script.Serialization;
using System.Xml;
using System.Xml.Linq;
using AlveZa;
using AlveZa.Components.Tags;

// The security client (014) talks HTTP to engines of build 5 and later (build 4 and earlier: TLS on a raw socket).
[assembly: System.Reflection.AssemblyVersion("3.0.5.0")]

namespace EngineStandIn
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            int port = 19336;
            string data = "SampleData";
            for (int i = 0; i < args.Length - 1; i++)
            {
                if (args[i] == "--port") port = int.Parse(args[i + 1]);
                if (args[i] == "--data") data = args[i + 1];
            }
            var engine = new Engine(data);
            engine.Listen(port);
            Console.WriteLine($"Engine stand-in on 127.0.0.1:{port}, data folder {engine.DataPath}");
            Thread.Sleep(Timeout.Infinite);
        }
    }

    /// <summary>One Response row of the DataServ_Response the clients read.</summary>
    public class Answer
    {
        public int Status = 1;
        public string Class = "System.String";
        public string Data = "";
        public bool Compressed;
        public Answer(string data, string cls = "System.String", int status = 1) { Data = data; Class = cls; Status = status; }
        public static Answer Fail(string message) => new Answer(message, "System.String", 0);
    }

    public class Engine
    {
        public string DataPath { get; }
        private readonly object sync = new object();
        private TagList tags = new TagList();
        private bool capturing, recording;
        private string address = "";
        private const string EnvironmentItems = "Beltador Environment Items";
        // Security sessions: key -> user name ("" for a session that names no user).
        private readonly Dictionary<string, string> sessions = new Dictionary<string, string>();
        private static readonly HashSet<string> Acknowledged = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        { "RunThisModel", "StartCycle", "ResetAllCycles", "Restart", "TOGGLEVISIBILITY",
          "CancelDSUpdateTimer", "ApplyDSVersionUpdate", "RequestTableAnnotationRun", "UpdatePendingScanItem", "AdditionalScans" };

        public Engine(string dataPath)
        {
            DataPath = Path.GetFullPath(dataPath).TrimEnd('/') + "/";
            LoadTags();
        }

        /// <summary>Accepts connections on the loopback port (0 picks a free one) and returns the port.</summary>
        public int Listen(int port)
        {
            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            address = listener.LocalEndpoint.ToString();
            new Thread(() => { while (true) { var client = listener.AcceptTcpClient(); ThreadPool.QueueUserWorkItem(_ => Serve(client)); } }) { IsBackground = true }.Start();
            return ((IPEndPoint)listener.LocalEndpoint).Port;
        }

        // One request a connection: "GET /cmd\r\n\r\n" (the raw form, answered with the XML and CRLFCRLF) or an HTTP
        // request (a version on the request line or header lines, answered with a status line and Content-Length).
        private void Serve(TcpClient client)
        {
            using (client)
            {
                try
                {
                    var stream = client.GetStream();
                    stream.ReadTimeout = 30000;
                    var request = new MemoryStream();
                    var buffer = new byte[8192];
                    int end;
                    while ((end = IndexOfBlankLine(request)) < 0)
                    {
                        int n = stream.Read(buffer, 0, buffer.Length);
                        if (n <= 0) break;
                        request.Write(buffer, 0, n);
                    }
                    string head = Encoding.UTF8.GetString(request.ToArray(), 0, end < 0 ? (int)request.Length : end);
                    string[] lines = head.Split(new[] { "\r\n" }, StringSplitOptions.None);
                    // A POST carries its form fields in a body of Content-Length bytes after the blank line.
                    int length = lines.Select(l => Regex.Match(l, @"^Content-Length:\s*(\d+)", RegexOptions.IgnoreCase)).Where(m => m.Success).Select(m => int.Parse(m.Groups[1].Value)).FirstOrDefault();
                    while (end >= 0 && request.Length < end + 4 + length)
                    {
                        int n = stream.Read(buffer, 0, buffer.Length);
                        if (n <= 0) break;
                        request.Write(buffer, 0, n);
                    }
                    string body = end < 0 ? "" : Encoding.UTF8.GetString(request.ToArray(), end + 4, (int)request.Length - end - 4);
                    string target = lines[0].Substring(lines[0].IndexOf(' ') + 1);
                    bool http = Regex.IsMatch(target, @"\sHTTP/\d\.\d$") || lines.Length > 1;
                    target = Regex.Replace(target, @"\sHTTP/\d\.\d$", "").Trim();

                    string contentType = "text/xml; charset=utf-8";
                    int code = 200;
                    byte[] answer = Handle(target, body, http, ref contentType, ref code);
                    if (http)
                    {
                        string status = $"HTTP/1.1 {code} {(code == 200 ? "OK" : "Not Found")}\r\nContent-Type: {contentType}\r\nContent-Length: {answer.Length}\r\nConnection: close\r\n\r\n";
                        answer = Encoding.ASCII.GetBytes(status).Concat(answer).ToArray();
                    }
                    else
                    {
                        answer = answer.Concat(new byte[] { 13, 10, 13, 10 }).ToArray();
                    }
                    stream.Write(answer, 0, answer.Length);
                    client.Client.Shutdown(SocketShutdown.Send);
                    stream.ReadTimeout = 2000;
                    try { while (stream.Read(buffer, 0, buffer.Length) > 0) { } } catch (IOException) { }
                }
                catch (Exception ex)
                {
                    Console.WriteLine($"  connection failed: {ex.Message}");
                }
            }
        }

        private static int IndexOfBlankLine(MemoryStream ms)
        {
            byte[] buffer = ms.GetBuffer();
            for (int i = 0; i + 3 < ms.Length; i++)
                if (buffer[i] == 13 && buffer[i + 1] == 10 && buffer[i + 2] == 13 && buffer[i + 3] == 10) return i;
            return -1;
        }

        private byte[] Handle(string target, string body, bool http, ref string contentType, ref int code)
        {
            if (target.StartsWith("/")) target = target.Substring(1);
            // Several clients hand "GET /cmd" to ReadBeltadorEngineXML, which puts "GET /" before it once more.
            if (target.StartsWith("GET /", StringComparison.OrdinalIgnoreCase)) target = target.Substring(5);
            // The security client escapes the whole command, '?' and '&' included.
            if (!target.Contains("?") && target.IndexOf("%3F", StringComparison.OrdinalIgnoreCase) >= 0) target = Uri.UnescapeDataString(target);
            int queryStart = target.IndexOf('?');
            string cmd = Uri.UnescapeDataString(queryStart < 0 ? target : target.Substring(0, queryStart));
            var args = new List<KeyValuePair<string, string>>();
            foreach (string part in (queryStart < 0 ? "" : target.Substring(queryStart + 1)).Split('&'))
            {
                if (part.Length == 0) continue;
                int equalsAt = part.IndexOf('=');
                args.Add(new KeyValuePair<string, string>(Uri.UnescapeDataString(equalsAt < 0 ? part : part.Substring(0, equalsAt)), equalsAt < 0 ? "" : Uri.UnescapeDataString(part.Substring(equalsAt + 1))));
            }
            foreach (string part in body.Split('&'))
            {
                int equalsAt = part.IndexOf('=');
                if (equalsAt > 0) args.Add(new KeyValuePair<string, string>(WebUtility.UrlDecode(part.Substring(0, equalsAt)), WebUtility.UrlDecode(part.Substring(equalsAt + 1))));
            }
            string Arg(string name) => args.FirstOrDefault(a => a.Key.Equals(name, StringComparison.OrdinalIgnoreCase)).Value;

            List<Answer> answers;
            try
            {
                if (cmd.StartsWith("%%SPECIAL::", StringComparison.OrdinalIgnoreCase))
                {
                    // A plain GET of a file in the data folder returns the file itself.
                    string file = Resolve(cmd);
                    Console.WriteLine($"{DateTime.Now:HH:mm:ss} {cmd} -> {(File.Exists(file) ? "file" : "not found")}");
                    if (File.Exists(file)) return File.ReadAllBytes(file);
                    if (http) { code = 404; return new byte[0]; }
                    answers = new List<Answer> { Answer.Fail($"File '{cmd}' not found.") };
                }
                else if (cmd.Equals("WorkOrder", StringComparison.OrdinalIgnoreCase) && (Arg("WorkOrder") != null || "PAGE".Equals(Arg("ACTION"), StringComparison.OrdinalIgnoreCase)))
                {
                    // A work order's definition is read as JSON and its page as HTML, not in a DataServ_Response.
                    string text = WorkOrder(Arg("ACTION"), Arg("WorkOrder"), Arg("Page"), ref contentType);
                    Console.WriteLine($"{DateTime.Now:HH:mm:ss} {Short(target)} -> {contentType}");
                    return Encoding.UTF8.GetBytes(text);
                }
                else
                {
                    lock (sync)
                    {
                        answers = Run(cmd, args, Arg);
                        // The engine hands its prompts to the HMI with the answer to the HMI's tag-list read (the raw form).
                        if (!http && cmd.Equals("READ", StringComparison.OrdinalIgnoreCase) && "TAGLIST".Equals(Arg("TAGSCOPE"), StringComparison.OrdinalIgnoreCase)) answers.AddRange(Prompts());
                    }
                }
            }
            catch (Exception ex)
            {
                answers = new List<Answer> { Answer.Fail(ex.Message) };
            }
            Console.WriteLine($"{DateTime.Now:HH:mm:ss} {Short(target)} -> {answers[0].Status} {Short(answers[0].Data.Length <= 120 ? answers[0].Data : answers[0].Class)}");
            return Response("/" + Short(target, 256), answers);
        }

        private List<Answer> Run(string cmd, List<KeyValuePair<string, string>> args, Func<string, string> Arg)
        {
            switch (cmd.ToUpperInvariant())
            {
                case "STATUS":
                    return One($"StatusMessageResponse?Type:{Arg("Type") ?? "ENGINE"}&AssemblyVersion:{typeof(Engine).Assembly.GetName().Version}");
                case "LOG":
                    Console.WriteLine($"  LOG [{Arg("EVENT")}] {Arg("MESSAGE")}");
                    return One($"Logged: {Arg("MESSAGE")}");
                case "GETSPECIALTAG":
                    if (!"CONFIGURATIONDATAPATH".Equals(Arg("SPECIALTAG"), StringComparison.OrdinalIgnoreCase)) return Fail($"Special tag '{Arg("SPECIALTAG")}' is not served.");
                    return One(DataPath);
                case "GETFILE":
                    {
                        string file = Resolve(Arg("PATH") ?? "");
                        if (!File.Exists(file)) return Fail($"File '{Arg("PATH")}' not found.");
                        if ("byte".Equals(Arg("TYPE"), StringComparison.OrdinalIgnoreCase)) return One(ToBase64(File.ReadAllBytes(file)), "System.Byte[]");
                        return One(ToBase64(new BeltaDorFile(file)), typeof(BeltaDorFile).FullName);
                    }
                case "PUTFILE":
                case "UPDATEMAILCONFIGURATION":
                    {
                        var file = (BeltaDorFile)FromBase64(Arg("FILE"));
                        string name = cmd.Equals("PutFile", StringComparison.OrdinalIgnoreCase) ? file.Name : "MailConfiguration.encrypted";
                        string dir = Arg("PATH");
                        string path = Resolve(string.IsNullOrEmpty(dir) ? name : dir.TrimEnd('\\', '/') + "/" + name);
                        Directory.CreateDirectory(Path.GetDirectoryName(path));
                        if (File.Exists(path)) File.SetAttributes(path, FileAttributes.Normal);
                        file.Save(path);
                        if (name.Equals("Tag.xml", StringComparison.OrdinalIgnoreCase) || name.Equals("TagGroup.xml", StringComparison.OrdinalIgnoreCase)) LoadTags();
                        return One($"File '{name}' Saved.");
                    }
                case "REMOVEFILE":
                    {
                        string file = Resolve(Arg("PATH") ?? "");
                        if (!File.Exists(file)) return Fail($"File '{Arg("PATH")}' not found.");
                        File.Delete(file);
                        return One($"File '{Arg("PATH")}' Removed.");
                    }
                case "RENAMEFILE":
                    {
                        string file = Resolve(Arg("PATH") ?? "");
                        if (!File.Exists(file)) return Fail($"File '{Arg("PATH")}' not found.");
                        File.Move(file, Path.Combine(Path.GetDirectoryName(file), Arg("RENAME")));
                        return One($"File '{Arg("PATH")}' Renamed.");
                    }
                case "GETDIRECTORY":
                    {
                        string dir = Resolve(Arg("PATH") ?? "");
                        if (!Directory.Exists(dir)) return Fail($"Directory '{Arg("PATH")}' not found.");
                        var files = new BeltadorFileCollection();
                        foreach (string f in Directory.GetFiles(dir)) files.Add(new BeltaDorFile(f));
                        return One(ToBase64(files), typeof(BeltadorFileCollection).FullName);
                    }
                case "GETDIRECTORYINFO":
                    {
                        string dir = Resolve(Arg("PATH") ?? "");
                        if (!Directory.Exists(dir)) return Fail($"Directory '{Arg("PATH")}' not found.");
                        if ("System".Equals(Arg("TYPE"), StringComparison.OrdinalIgnoreCase)) return One(ToBase64(new DirectoryInfo(dir).GetFiles().ToList()), typeof(List<FileInfo>).FullName);
                        return One(ToBase64(new BeltadorDirectoryInfo(dir)), typeof(BeltadorDirectoryInfo).FullName);
                    }
                case "READ":
                    switch ((Arg("TAGSCOPE") ?? "").ToUpperInvariant())
                    {
                        case "TAG":
                            Tag tag = tags.Tag(Arg("TAGNAME") ?? "");
                            if (tag == null) return Fail($"Tag '{Arg("TAGNAME")}' not found.");
                            if ("True".Equals(Arg("VALUEONLY"), StringComparison.OrdinalIgnoreCase)) return One(Convert.ToString(tag.Value, CultureInfo.InvariantCulture));
                            return One(ToBase64(tag), typeof(Tag).FullName);
                        case "TAGGROUP":
                            TagGroup group = tags.TagGroups[Arg("GROUPNAME") ?? ""];
                            if (group == null) return Fail($"Tag group '{Arg("GROUPNAME")}' not found.");
                            return One(ToBase64(group), typeof(TagGroup).FullName);
                        case "TAGLIST":
                            return One(ToBase64(tags), typeof(TagList).FullName);
                    }
                    return Fail($"Tag scope '{Arg("TAGSCOPE")}' is not served.");
                case "WRITE":
                    {
                        if (!"KEYPAIR".Equals(Arg("WRITESTYLE"), StringComparison.OrdinalIgnoreCase)) return Fail($"Write style '{Arg("WRITESTYLE")}' is not served.");
                        var pairs = args.Where(a => !a.Key.Equals("WRITESTYLE", StringComparison.OrdinalIgnoreCase)).ToList();
                        foreach (var pair in pairs)
                        {
                            Tag tag = tags.Tag(pair.Key);
                            if (tag == null) return Fail($"Tag '{pair.Key}' not found.");
                            tag.Value = pair.Value;
                            if (tag.GroupName == EnvironmentItems) UpdateEnvironmentItem(tag.Name, pair.Value);
                        }
                        return One($"Wrote {pairs.Count} Tag(s).");
                    }
                case "GETDATA":
                    {
                        DataTable table = LoadTable(Arg("TABLE"), out _);
                        var rows = Select(table, Arg("CRITERIA"), Arg("SORTFIELD"), Arg("SORTDIRECTION"));
                        int perPage = int.TryParse(Arg("ROWSPERPAGE"), out int p) ? p : -1;
                        int page = Math.Max(1, int.TryParse(Arg("PAGENUMBER"), out int n) ? n : 1);
                        if (perPage > 0) rows = rows.Skip((page - 1) * perPage).Take(perPage).ToArray();
                        var result = new DataSet();
                        result.Tables.Add(table.Clone());
                        foreach (DataRow r in rows) result.Tables[0].ImportRow(r);
                        string format = Arg("RETURNFORMAT");
                        if (format != null)
                        {
                            // An export (the data dump) comes back as a file: the rows as CSV under a line of column names,
                            // or as XML with its schema.
                            string exportFile = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
                            if (format.Equals("CSV", StringComparison.OrdinalIgnoreCase))
                                File.WriteAllLines(exportFile, new[] { string.Join(",", result.Tables[0].Columns.Cast<DataColumn>().Select(c => Csv(c.ColumnName))) }
                                    .Concat(result.Tables[0].AsEnumerable().Select(r => string.Join(",", r.ItemArray.Select(Csv)))));
                            else
                                result.WriteXml(exportFile, XmlWriteMode.WriteSchema);
                            var export = new BeltaDorFile(exportFile) { Name = result.Tables[0].TableName + "." + format.ToLowerInvariant() };
                            File.Delete(exportFile);
                            return One(ToBase64(export), typeof(BeltaDorFile).FullName);
                        }
                        return new List<Answer> { new Answer(ToBase64(result, true), "System.DataSet") { Compressed = true } };
                    }
                case "GETROWCOUNT":
                    return One(Select(LoadTable(Arg("TABLE"), out _), Arg("CRITERIA"), null, null).Length.ToString(), "System.Int32");
                case "SETDATA":
                case "DELETEDATA":
                    {
                        DataTable table = LoadTable(Arg("TABLE"), out DataRow definition);
                        DataRow row;
                        bool insert = "True".Equals(Arg("INSERT"), StringComparison.OrdinalIgnoreCase);
                        if (insert)
                        {
                            row = table.NewRow();
                            string identity = definition["IdentityColumn"].ToString();
                            if (table.Columns.Contains(identity) && !args.Any(a => a.Key.Equals(identity + "_NEW", StringComparison.OrdinalIgnoreCase)))
                                row[identity] = Convert.ChangeType(table.AsEnumerable().Select(r => Convert.ToInt64(r[identity] is DBNull ? 0 : r[identity])).DefaultIfEmpty(0).Max() + 1, table.Columns[identity].DataType);
                            table.Rows.Add(row);
                        }
                        else
                        {
                            var olds = args.Where(a => a.Key.EndsWith("_OLD", StringComparison.OrdinalIgnoreCase)).ToList();
                            row = table.AsEnumerable().FirstOrDefault(r => olds.All(o => Cell(r, o.Key) == o.Value));
                            if (row == null) return Fail($"No row of '{Arg("TABLE")}' matches the old values.");
                        }
                        if (cmd.Equals("DeleteData", StringComparison.OrdinalIgnoreCase)) row.Delete();
                        else
                            foreach (var a in args.Where(a => a.Key.EndsWith("_NEW", StringComparison.OrdinalIgnoreCase)))
                                row[a.Key.Substring(0, a.Key.Length - 4)] = a.Value == "[NULL]" ? (object)DBNull.Value : a.Value;
                        SaveTable(table, definition);
                        return One(cmd.Equals("DeleteData", StringComparison.OrdinalIgnoreCase) ? "Data Deleted." : "Data Saved.");
                    }
                case "SETGLOBALPRESET":
                    {
                        var recipes = ReadDataSet("Recipe.xml");
                        DataRow recipe = recipes.Tables["RECIPE"].AsEnumerable().FirstOrDefault(r => r["Name"].ToString() == Arg("RECIPENAME"));
                        if (recipe == null) return Fail($"Recipe '{Arg("RECIPENAME")}' not found.");
                        DataTable table = LoadTable(recipe["SourceTable"].ToString(), out DataRow definition);
                        if (!table.Columns.Contains(Arg("RECIPEFIELD") ?? "")) return Fail($"Field '{Arg("RECIPEFIELD")}' not found in '{recipe["SourceTable"]}'.");
                        foreach (DataRow r in table.Rows) r[Arg("RECIPEFIELD")] = Arg("NEWVALUE");
                        SaveTable(table, definition);
                        return One($"Global Preset Applied to {table.Rows.Count} Row(s).");
                    }
                case "GETALLENVIRONMENTITEMS":
                    {
                        var environment = ReadDataSet("Environment.xml");
                        var lookups = AlveZa.Global.Functions.CompileLookupListCollectionFromDataset(ReadDataSet("IDLookups.xml"), "ENV::");
                        return new List<Answer> { new Answer(ToBase64(environment.Tables["ENVIRONMENTITEM"]), "System.Data.DataTable"),
                                                  new Answer(ToBase64(lookups), typeof(LookupListCollection).FullName) };
                    }
                case "UPDATEENVIRONMENTITEM":
                    {
                        if (!UpdateEnvironmentItem(Arg("ITEMNAME"), Arg("ITEMVALUE"))) return Fail($"Environment item '{Arg("ITEMNAME")}' not found.");
                        Tag tag = tags.Tag(EnvironmentItems, Arg("ITEMNAME"));
                        if (tag != null) tag.Value = Arg("ITEMVALUE");
                        return One("Environment Updated Successfully");
                    }
                case "NETWORKSTATUS":
                    {
                        // What a phone needs to reach this station (the diagnostics window shows it as a QR): the engine's
                        // address and the PLCs of PLC.xml.
                        var plcs = File.Exists(Resolve("PLC.xml")) ? ReadDataSet("PLC.xml").Tables["PLC"].AsEnumerable().Select(p => new Dictionary<string, object> { { "Name", Field(p, "PLCName") }, { "IP", Field(p, "IP") } }).ToList() : new List<Dictionary<string, object>>();
                        return One(new JavaScriptSerializer().Serialize(new Dictionary<string, object> { { "Engine", address }, { "PLCs", plcs } }));
                    }
                case "BITWRITE":
                    {
                        // One bit (BitPos, 0 when not given) of the tag's value set to Value (1 or 0).
                        Tag tag = tags.Tag(Arg("TAG") ?? "");
                        if (tag == null) return Fail($"Tag '{Arg("TAG")}' not found.");
                        int bit = int.TryParse(Arg("BITPOS"), out int b) ? b : 0;
                        long value = Convert.ToInt64(tag.Value, CultureInfo.InvariantCulture);
                        tag.Value = Arg("VALUE") == "1" ? value | (1L << bit) : value & ~(1L << bit);
                        return One($"Wrote Bit {bit} of Tag '{Arg("TAG")}'.");
                    }
                case "GETHMIPLUGINMENUITEMS":
                    {
                        // The HMI's plug-in menu: the plug-ins of the folder Plugins/ by name, separated by '|'.
                        string dir = Resolve("Plugins");
                        return One(string.Join("|", Directory.Exists(dir) ? Directory.GetFiles(dir).Select(Path.GetFileNameWithoutExtension).Distinct().OrderBy(n => n) : Enumerable.Empty<string>()));
                    }
                case "RUNHMIPLUGIN":
                    {
                        // A plug-in chosen from the HMI's menu (a form post) runs for the screen shown there: here it is logged.
                        string dir = Resolve("Plugins");
                        if (!Directory.Exists(dir) || !Directory.GetFiles(dir).Any(f => Path.GetFileNameWithoutExtension(f).Equals(Arg("pluginToRun"), StringComparison.OrdinalIgnoreCase)))
                            return Fail($"Plugin '{Arg("pluginToRun")}' not found.");
                        Console.WriteLine($"  plugin {Arg("pluginToRun")} run for screen {Arg("screenName")}");
                        return One($"Plugin '{Arg("pluginToRun")}' Run.");
                    }
                case "RESPONDSCREENREQUEST":
                    {
                        // The HMI's picture for a screen request, kept under ScreenRequests/<the request> (a circuit's end of
                        // cycle screens, which the output view lists).
                        var file = (BeltaDorFile)FromBase64(Arg("FILE"));
                        string path = Resolve($"ScreenRequests/{Arg("ORIGINALREQUEST")}/{file.Name}");
                        Directory.CreateDirectory(Path.GetDirectoryName(path));
                        file.Save(path);
                        return One($"Screen Request '{Arg("ORIGINALREQUEST")}' Saved.");
                    }
                case "TOGGLEDATACAPTURE":
                    capturing = !capturing;
                    return One("Data Capture " + (capturing ? "Started" : "Stopped"));
                case "STARTRECORDING":
                case "STOPRECORDING":
                    recording = cmd.Equals("STARTRECORDING", StringComparison.OrdinalIgnoreCase);
                    return One("Recording " + (recording ? "Started" : "Stopped"));
                case "GETRECIPES":
                    {
                        // The recipes of Recipe.xml, each with its fields, as the HMI's recipe window reads them.
                        var ds = new DataSet();
                        ds.ReadXmlSchema(new StringReader(Files.GetSchema(Files.RECIPE)));
                        ds.ReadXml(Resolve(Files.RECIPE));
                        var recipes = new LanvoVo.RecipeCollection();
                        foreach (DataRow r in ds.Tables["RECIPE"].Rows) recipes.Add(new LanvoVo.Recipe(r, r.GetChildRows(ds.Tables["RECIPE"].ChildRelations[0])));
                        return One(ToBase64(recipes), typeof(LanvoVo.RecipeCollection).FullName);
                    }
                case "IGNOREDSVERSIONUPDATE":
                    // The stand-in has no update timer: it only answers in the words the HMI reads.
                    return One("All".Equals(Arg("VERSION"), StringComparison.OrdinalIgnoreCase) ? "All Version Updates Ignored" : "Current Version Update Ignored");
                case "SNIFFERTESTSGET":
                    {
                        // The sniffer tests as the editor saved them (PutFile of SnifferTests.xml); none saved: an empty list.
                        string file = Resolve("SnifferTests.xml");
                        return One(Convert.ToBase64String(File.Exists(file) ? File.ReadAllBytes(file) : Encoding.UTF8.GetBytes("<ArrayOfSnifferTest />")), "System.Byte[]");
                    }
                case "GETCACHEFAILURESTATUS":
                    // No re-transmission cache here: no frames waiting and no failures.
                    return One("FPS:0");
                case "SECURITYSTARTSESSION":
                    {
                        // The password comes encrypted (014's SecurityManager.Encrypt) and is checked against the
                        // user's salted hash; a non-persistent session names no user (the client checks the password).
                        string key = Guid.NewGuid().ToString();
                        if (!"True".Equals(Arg("NONPERSISTENT"), StringComparison.OrdinalIgnoreCase))
                        {
                            DataRow user = SecurityUser(ReadDataSet("Security.xml"), Arg("USERNAME"));
                            string password = TormeMex.SecurityManager.Decrypt((Arg("PASSWORD") ?? "").Replace(' ', '+'));
                            if (user == null || TormeMex.modSecurity.HashAndSalt(password, user["salt"].ToString()) != user["hash"].ToString())
                                return One("The username or password are incorrect.");
                        }
                        sessions[key] = Arg("USERNAME") ?? "";
                        return One("VALID:" + key);
                    }
                case "SECURITYUSERREQUEST":
                    {
                        if (!sessions.ContainsKey(Arg("SESSIONKEY") ?? "")) return Fail($"Security session '{Arg("SESSIONKEY")}' is not valid.");
                        var security = ReadDataSet("Security.xml");
                        DataRow user = SecurityUser(security, Arg("USERNAME"));
                        // Every permission named in the file is known; the user's and its groups' grants allow it.
                        var levels = new TormeMex.PermissionLevels();
                        var groups = security.Tables["Security_Groups"].AsEnumerable().Where(g => user != null && g["username"].ToString().Equals(user["username"].ToString(), StringComparison.OrdinalIgnoreCase)).Select(g => g["groupname"].ToString()).ToList();
                        foreach (DataRow p in security.Tables["Permissions"].Rows)
                            levels.UpdatePermission(p["permissions_string"].ToString(), false);
                        foreach (DataRow p in security.Tables["Permissions"].Rows)
                            if (user != null && (Field(p, "username").Equals(user["username"].ToString(), StringComparison.OrdinalIgnoreCase) || groups.Contains(Field(p, "groupname"))))
                                levels.UpdatePermission(p["permissions_string"].ToString(), true);
                        if (user == null) return One(ToBase64(new TormeMex.BeltadorUser("NotAUser", "", "", false, levels)), typeof(TormeMex.BeltadorUser).FullName);
                        levels.UpdatePermission("JustLogin", true);
                        levels.UpdatePermission("CanStartRemoteSecuritySession", true);
                        return One(ToBase64(new TormeMex.BeltadorUser(user, levels)), typeof(TormeMex.BeltadorUser).FullName);
                    }
                case "SECURITYPERMISSIONNOTFOUND":
                    {
                        // A permission asked for that the file does not name yet joins it, allowed to no one.
                        var security = ReadDataSet("Security.xml");
                        var permissions = security.Tables["Permissions"];
                        if (!permissions.AsEnumerable().Any(p => p["permissions_string"].ToString() == Arg("PERMISSION")))
                        {
                            DataRow row = permissions.NewRow();
                            row["permissions_string"] = Arg("PERMISSION");
                            permissions.Rows.Add(row);
                            security.WriteXml(Resolve("Security.xml"));
                        }
                        return One($"Permission '{Arg("PERMISSION")}' Registered.");
                    }
                case "VALIDATEOPERATORBYPLUGIN":
                    {
                        // The plugin's list is the file Plugins/<name>.txt: one operator a line, "id" or "id,id to use";
                        // the answer is "valid,id to use" (empty: keep the ID given).
                        string list = Resolve($"Plugins/{Arg("PLUGINNAME")}.txt");
                        if (!File.Exists(list)) return Fail($"Plugin '{Arg("PLUGINNAME")}' not found.");
                        string found = File.ReadAllLines(list).Select(l => l.Trim()).FirstOrDefault(l => l.Split(',')[0] == Arg("OPERATOR"));
                        return One(found == null ? "False," : $"True,{(found.Contains(",") ? found.Split(',')[1] : "")}");
                    }
                case "WORKORDER":
                    {
                        string dir = Resolve("WorkOrders");
                        var ids = Directory.Exists(dir) ? Directory.GetFiles(dir, "*.xml").Select(Path.GetFileNameWithoutExtension).OrderBy(s => s).ToList() : new List<string>();
                        return One(new JavaScriptSerializer().Serialize(ids));
                    }
            }
            if (Acknowledged.Contains(cmd)) return One($"{cmd} Received.");
            return Fail($"Command '{cmd}' is not served by the engine stand-in.");
        }

        private static List<Answer> One(string data, string cls = "System.String") => new List<Answer> { new Answer(data, cls) };
        private static List<Answer> Fail(string message) => new List<Answer> { Answer.Fail(message) };

        private static byte[] Response(string originalRequest, List<Answer> answers)
        {
            var ms = new MemoryStream();
            using (var w = XmlWriter.Create(ms, new XmlWriterSettings { Encoding = new UTF8Encoding(false), NewLineHandling = NewLineHandling.Entitize }))
            {
                w.WriteStartElement("DataServ_Response");
                foreach (Answer a in answers)
                {
                    w.WriteStartElement("Response");
                    w.WriteElementString("OriginalRequest", originalRequest);
                    w.WriteElementString("RequestGUID", Guid.NewGuid().ToString());
                    w.WriteElementString("ResponseStatus", a.Status.ToString());
                    w.WriteElementString("ObjectClass", a.Class);
                    w.WriteElementString("ObjectVersion", "1");
                    w.WriteElementString("ObjectData", a.Data);
                    w.WriteElementString("ObjectCompressed", a.Compressed ? "true" : "false");
                    w.WriteEndElement();
                }
                w.WriteEndElement();
            }
            return ms.ToArray();
        }

        private static string Short(string s, int max = 120) => s == null ? "" : s.Length <= max ? s : s.Substring(0, max) + "...";

        // Paths name the data folder through %%SPECIAL::CONFIGURATIONDATAPATH%% and use '\'; like the engine's file
        // system, names match without regard to case.
        private string Resolve(string path)
        {
            path = Regex.Replace(path, "%%SPECIAL::CONFIGURATIONDATAPATH%%", DataPath.Replace("$", "$$"), RegexOptions.IgnoreCase).Replace('\\', '/');
            if (!Path.IsPathRooted(path)) path = DataPath + path;
            string current = "/";
            foreach (string part in path.Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries))
            {
                string next = Path.Combine(current, part);
                if (!File.Exists(next) && !Directory.Exists(next) && Directory.Exists(current))
                    next = Directory.GetFileSystemEntries(current).FirstOrDefault(e => Path.GetFileName(e).Equals(part, StringComparison.OrdinalIgnoreCase)) ?? next;
                current = next;
            }
            return current;
        }

        // An environment item's value in Environment.xml; false when the file names no such item.
        private bool UpdateEnvironmentItem(string name, string value)
        {
            var environment = ReadDataSet("Environment.xml");
            DataRow item = environment.Tables["ENVIRONMENTITEM"].AsEnumerable().FirstOrDefault(r => r["Name"].ToString() == name);
            if (item == null) return false;
            item["Value"] = value;
            environment.WriteXml(Resolve("Environment.xml"));
            return true;
        }

        // The prompts a user puts into the folder Prompts/, each file sent once to the HMI and then removed: <name>.xml
        // holds leak prompts (LEAKPROMPT.XML's rows, each with the CircuitID of its unit), <name>.txt the scan items of
        // ScannerConfig.xml to ask for, one a line (the additional scan-item operation).
        private List<Answer> Prompts()
        {
            var answers = new List<Answer>();
            string dir = Resolve("Prompts");
            foreach (string file in Directory.Exists(dir) ? Directory.GetFiles(dir).OrderBy(f => f).ToArray() : new string[0])
            {
                string text = File.ReadAllText(file);
                File.Delete(file);
                Console.WriteLine($"  prompt {Path.GetFileName(file)} sent");
                if (file.EndsWith(".xml", StringComparison.OrdinalIgnoreCase))
                {
                    var ds = new DataSet();
                    ds.ReadXmlSchema(new StringReader(Files.GetSchema(Files.LEAKPROMPT)));
                    ds.Tables["LEAKPROMPT"].Columns.Add("CircuitID");
                    ds.ReadXml(new StringReader(text));
                    foreach (DataRow row in ds.Tables["LEAKPROMPT"].Rows)
                        answers.Add(new Answer(ToBase64(new LanvoVo.LeakPrompt(row) { CircuitID = row["CircuitID"].ToString() }), typeof(LanvoVo.LeakPrompt).FullName));
                }
                else
                {
                    var op = new Operation("AdditionalScans", Operation.OperationType.Prompt_OK, "Enter Additional Scan Items", Operation.TriggerTypes.ParentOperation, "", null, "", Prompt.PromptTypes.Operation) { OnTheFly = true };
                    foreach (string item in text.Split('\n').Select(l => l.Trim()).Where(l => l != ""))
                        op.OperationFields.Add(new OperationField("COMMAND::" + item, "", OperationField.OperationFieldDirection.Set, "", item, true, item, typeof(string)));
                    answers.Add(new Answer(ToBase64(op), typeof(Operation).FullName));
                }
            }
            return answers;
        }

        private DataSet ReadDataSet(string name)
        {
            var ds = new DataSet();
            ds.ReadXml(Resolve(name));
            return ds;
        }

        private static string Field(DataRow row, string column) => row.Table.Columns.Contains(column) ? row[column].ToString() : "";

        private static DataRow SecurityUser(DataSet security, string name) =>
            security.Tables["Security_Users"].AsEnumerable().FirstOrDefault(u => u["username"].ToString().Equals(name ?? "", StringComparison.OrdinalIgnoreCase));

        private void LoadTags()
        {
            var groups = Typed("TAGGROUPS", "TAGGROUP", "GroupName", "GroupSource", "PollFrequency:long", "Designator");
            var rows = Typed("TAGS", "TAG", "Name", "GroupName", "Source", "TagType:int", "BitPos:int", "Alias", "InitialValue");
            if (File.Exists(Resolve("TagGroup.xml"))) groups.ReadXml(Resolve("TagGroup.xml"), XmlReadMode.IgnoreSchema);
            if (File.Exists(Resolve("Tag.xml"))) rows.ReadXml(Resolve("Tag.xml"), XmlReadMode.IgnoreSchema);
            // The engine shows its environment items as the tag group "Beltador Environment Items" (string tags).
            if (File.Exists(Resolve("Environment.xml")))
            {
                groups.Tables[0].Rows.Add("Beltador Environment Items", "ENVIRONMENT", 1000L, "");
                foreach (DataRow item in ReadDataSet("Environment.xml").Tables["ENVIRONMENTITEM"].Rows)
                    rows.Tables[0].Rows.Add(item["Name"], "Beltador Environment Items", "N/A", 7, 0, null, item["Value"]);
            }
            var list = new TagList();
            foreach (DataRow g in groups.Tables[0].Rows)
                list.TagGroups.Add(new TagGroup(g, rows.Tables[0].AsEnumerable().Where(t => t["GroupName"].Equals(g["GroupName"])).ToArray()));
            tags = list;
            Console.WriteLine($"Tags: {list.TagGroups.Count} group(s) from {DataPath}");
        }

        private static DataSet Typed(string dataSetName, string tableName, params string[] columns)
        {
            var ds = new DataSet(dataSetName);
            var table = ds.Tables.Add(tableName);
            foreach (string c in columns)
                table.Columns.Add(c.Split(':')[0], c.EndsWith(":long") ? typeof(long) : c.EndsWith(":int") ? typeof(int) : typeof(string));
            return ds;
        }

        // A table is named in Table.xml: an XML table keeps its rows in the file its ConnectionString names, any
        // other in <DatabaseName>.xml in the data folder; the columns come from its Field rows.
        private DataTable LoadTable(string name, out DataRow definition)
        {
            var ds = ReadDataSet("Table.xml");
            definition = ds.Tables["Table"].AsEnumerable().FirstOrDefault(r => r["Name"].ToString().Equals(name, StringComparison.OrdinalIgnoreCase));
            if (definition == null) throw new InvalidOperationException($"Table '{name}' is not defined in Table.xml.");
            string dbName = ds.Tables["Table"].Columns.Contains("DatabaseName") && definition["DatabaseName"] is string s && s != "" ? s : definition["Name"].ToString();
            var table = new DataSet().Tables.Add(dbName);
            foreach (DataRow f in ds.Relations.Contains("Table_Field") ? definition.GetChildRows("Table_Field") : new DataRow[0])
                table.Columns.Add(f["Name"].ToString(), Type.GetType(f["DataType"].ToString()) ?? typeof(string));
            string file = TableFile(definition, dbName);
            if (File.Exists(file)) table.DataSet.ReadXml(file, XmlReadMode.IgnoreSchema);
            return table;
        }

        private string TableFile(DataRow definition, string dbName) =>
            Resolve(definition["StorageType"].ToString() == "2" ? definition["ConnectionString"].ToString() : dbName + ".xml");

        private void SaveTable(DataTable table, DataRow definition)
        {
            table.AcceptChanges();
            table.DataSet.WriteXml(TableFile(definition, table.TableName));
        }

        private static string Csv(object value)
        {
            string text = Convert.ToString(value);
            return text.IndexOfAny(new[] { ',', '"', '\r', '\n' }) < 0 ? text : "\"" + text.Replace("\"", "\"\"") + "\"";
        }

        private static string Cell(DataRow row, string key)
        {
            object value = row[key.Substring(0, key.Length - 4)];
            return value is DBNull ? "[NULL]" : Convert.ToString(value);
        }

        private static DataRow[] Select(DataTable table, string criteria, string sortField, string sortDirection)
        {
            string sort = string.IsNullOrEmpty(sortField) ? "" : $"[{sortField}] {("DESC".Equals(sortDirection, StringComparison.OrdinalIgnoreCase) ? "DESC" : "ASC")}";
            var rows = table.Select("", sort);
            if (string.IsNullOrEmpty(criteria)) return rows;
            var list = (Bag)FromBase64(criteria);
            var items = list.Members.Values.OfType<ArrayList>().First().Cast<Bag>().ToList();
            return rows.Where(r => items.All(c => Matches(r, c))).ToArray();
        }

        // One criterion of the clients' CriterionCollection: its field's name, its compare type (Equal, NotEqual,
        // Contains, Between, GreaterThan, LessThan, StartsWith, EndsWith, In) and its operands.
        private static bool Matches(DataRow row, Bag criterion)
        {
            string field = (string)((Bag)criterion.Members["fField"]).Members["sName"];
            int compare = (int)((Bag)criterion.Members["ctRelation"]).Members["value__"];
            object a = criterion.Members["oOperand"], b = criterion.Members["oOperand2"], value = row[field];
            string text = Convert.ToString(value), operand = Convert.ToString(a);
            int Compare(object x) => Comparer.Default.Compare(value, Convert.ChangeType(x, row.Table.Columns[field].DataType, CultureInfo.InvariantCulture));
            bool equal = a is DBNull ? value is DBNull : !(value is DBNull) && (value is string ? text.Equals(operand, StringComparison.OrdinalIgnoreCase) : Compare(a) == 0);
            switch (compare)
            {
                case 0: return equal;
                case 1: return !equal;
                case 2: return text.IndexOf(operand, StringComparison.OrdinalIgnoreCase) >= 0;
                case 3: return a is DBNull ? !(value is DBNull) : !(value is DBNull) && Compare(a) >= 0 && Compare(b) <= 0;
                case 4: return !(value is DBNull) && Compare(a) > 0;
                case 5: return !(value is DBNull) && Compare(a) < 0;
                case 6: return text.StartsWith(operand, StringComparison.OrdinalIgnoreCase);
                case 7: return text.EndsWith(operand, StringComparison.OrdinalIgnoreCase);
                case 8: return operand.Split(',').Any(o => o.Trim().Trim('\'').Equals(text, StringComparison.OrdinalIgnoreCase));
                case 9: return !(value is DBNull) && Compare(a) >= 0;
            }
            throw new NotSupportedException($"Compare type {compare} is not served.");
        }

        private string WorkOrder(string action, string id, string page, ref string contentType)
        {
            var definition = XDocument.Load(Resolve($"WorkOrders/{id}.xml")).Root;
            var pages = definition.Elements("Page").Select(p => new Dictionary<string, object> {
                { "Number", int.Parse((string)p.Attribute("number")) }, { "Title", (string)p.Attribute("title") },
                { "Elements", p.Elements().Select(e => e.Attributes().ToDictionary(x => x.Name.LocalName, x => (object)x.Value)).ToList() } }).ToList();
            if (!"PAGE".Equals(action, StringComparison.OrdinalIgnoreCase))
            {
                contentType = "application/json";
                return new JavaScriptSerializer().Serialize(new Dictionary<string, object> {
                    { "Id", (string)definition.Attribute("id") }, { "Title", (string)definition.Attribute("title") }, { "Pages", pages } });
            }
            contentType = "text/html; charset=utf-8";
            var shown = definition.Elements("Page").FirstOrDefault(p => page == null || (string)p.Attribute("number") == page);
            var html = new StringBuilder($"<html><body><h1>{WebUtility.HtmlEncode((string)definition.Attribute("title"))}</h1>");
            foreach (var e in shown?.Elements() ?? Enumerable.Empty<XElement>())
                html.Append($"<p>{WebUtility.HtmlEncode(e.Name.LocalName)}: {WebUtility.HtmlEncode((string)e.Attribute("label") ?? e.Value)}</p>");
            return html.Append("</body></html>").ToString();
        }

        private static string ToBase64(object obj, bool compress = false)
        {
            var ms = new MemoryStream();
            new BinaryFormatter().Serialize(ms, obj);
            if (!compress) return Convert.ToBase64String(ms.ToArray());
            var zipped = new MemoryStream();
            using (var gz = new GZipStream(zipped, CompressionMode.Compress)) gz.Write(ms.ToArray(), 0, (int)ms.Length);
            return Convert.ToBase64String(zipped.ToArray());
        }

        private static object FromBase64(string text) =>
            new BinaryFormatter { Binder = new AnyBinder() }.Deserialize(new MemoryStream(Convert.FromBase64String(text.Replace(' ', '+'))));
    }

    /// <summary>Binds the clients' types that are loaded here, and reads any other (the data layer's criteria) into a Bag.</summary>
    internal sealed class AnyBinder : SerializationBinder
    {
        public override Type BindToType(string assemblyName, string typeName)
        {
            // The data layer's criteria are read by field name, whether or not that layer is loaded here.
            if (assemblyName.StartsWith("032_AlveZaFenbeTro,")) return typeof(Bag);
            try { return Type.GetType(typeName + ", " + assemblyName) ?? typeof(Bag); }
            catch (Exception) { return typeof(Bag); }
        }
    }

    /// <summary>The serialized members of an object whose class is not loaded here, by field name.</summary>
    [Serializable]
    internal sealed class Bag : ISerializable
    {
        public readonly Dictionary<string, object> Members = new Dictionary<string, object>();
        private Bag(SerializationInfo info, StreamingContext context)
        {
            foreach (SerializationEntry e in info) Members[e.Name.Substring(e.Name.LastIndexOf('+') + 1)] = e.Value;
        }
        public void GetObjectData(SerializationInfo info, StreamingContext context) { }
    }
}
