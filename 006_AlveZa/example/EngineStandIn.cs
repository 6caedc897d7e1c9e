// A stand-in for the engine's HTTP interface (the engine is not in this repository): answers the three requests
// LogForm and LoggingUtility send (GETSPECIALTAG, GETDIRECTORYINFO, GETFILE) for one station folder on 127.0.0.1.
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading.Tasks;
using System.Web;
using AlveZa.Global;

namespace AlveZa.Example
{
    public sealed class EngineStandIn : IDisposable
    {
        private const string ResponseSchema = "<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"BeltaDor_Response\">    <xs:complexType>      <xs:sequence>        <xs:element name=\"Response\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"OriginalRequest\" type=\"xs:string\" />              <xs:element name=\"RequestGUID\" type=\"xs:string\" />              <xs:element name=\"ResponseStatus\" type=\"xs:int\" />              <xs:element name=\"ObjectClass\" type=\"xs:string\" nillable=\"true\" />              <xs:element name=\"ObjectVersion\" type=\"xs:decimal\" nillable=\"true\" />              <xs:element name=\"ObjectData\" type=\"xs:string\" />              <xs:element name=\"ObjectCompressed\" type=\"xs:boolean\" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>";

        private readonly HttpListener listener = new HttpListener();
        private readonly string configurationDataPath;

        /// <summary>
        /// Serves the station whose configuration data folder is configurationDataPath (its logs in Log/ below it).
        /// </summary>
        public EngineStandIn(string configurationDataPath)
        {
            this.configurationDataPath = Path.GetFullPath(configurationDataPath);
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            var port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            Address = "http://127.0.0.1:" + port;
            listener.Prefixes.Add(Address + "/");
            listener.Start();
            Task.Run(() => Serve());
        }

        public string Address { get; }

        private void Serve()
        {
            while (listener.IsListening)
            {
                HttpListenerContext context;
                try { context = listener.GetContext(); }
                catch (Exception) { return; }
                Answer(context);
            }
        }

        private void Answer(HttpListenerContext context)
        {
            var command = context.Request.Url.AbsolutePath.Trim('/').ToUpperInvariant();
            var query = HttpUtility.ParseQueryString(context.Request.Url.Query);
            var path = (query["PATH"] ?? "").Replace('\\', '/');
            int status = 1;
            string data;
            try
            {
                switch (command)
                {
                    case "GETSPECIALTAG" when string.Equals(query["SPECIALTAG"], "CONFIGURATIONDATAPATH", StringComparison.OrdinalIgnoreCase):
                        data = configurationDataPath;
                        break;
                    case "GETDIRECTORYINFO":
                        data = Functions.SerializeToBase64(new DirectoryInfo(path).GetFiles().ToList());
                        break;
                    case "GETFILE":
                        data = Functions.SerializeToBase64(File.ReadAllBytes(path));
                        break;
                    default:
                        status = 0;
                        data = "Unrecognized request " + command;
                        break;
                }
            }
            catch (Exception ex)
            {
                status = 0;
                data = ex.Message;
            }

            var response = new DataSet();
            response.ReadXmlSchema(new StringReader(ResponseSchema));
            var row = response.Tables["Response"].NewRow();
            row["OriginalRequest"] = context.Request.RawUrl;
            row["RequestGUID"] = Guid.NewGuid().ToString();
            row["ResponseStatus"] = status;
            row["ObjectData"] = data;
            row["ObjectCompressed"] = false;
            response.Tables["Response"].Rows.Add(row);
            using (var output = context.Response.OutputStream)
            {
                response.WriteXml(output);
            }
        }

        public void Dispose()
        {
            listener.Close();
        }
    }
}
