/*
 * Tests the LocalUpdate web app and tray host. Each test instance creates its own work and engine
 * folders, makes the work folder the current directory, sets EngineService.EngineFolder and starts
 * the OWIN app on a free loopback port. Dispose undoes all of this in reverse. Requests go through
 * one HttpClient that keeps cookies, so a login stays in effect for later calls in the same test.
 * The tests cover login, error bodies, file upload, backup contents, HMI process control and the
 * tray's Exit.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Sockets;
using System.Threading;
using System.Windows.Forms;
using LocalUpdate;
using LocalUpdate.Web;
using LocalUpdate.Web.Services;
using Microsoft.Owin.Hosting;
using Xunit;

// Each test serves the web app on a loopback port over an engine folder of its own, from a work folder of its own.
public class LocalUpdateTests : IDisposable
{
    private readonly string _work = Path.Combine(Path.GetTempPath(), "035_LocalUpdate.Tests", Guid.NewGuid().ToString("N"));
    private readonly string _engine, _directory = Directory.GetCurrentDirectory();
    private readonly IDisposable _server;
    private readonly HttpClient _client;

    public LocalUpdateTests()
    {
        _engine = Directory.CreateDirectory(Path.Combine(_work, "engine")).FullName;
        Directory.SetCurrentDirectory(_work);
        EngineService.EngineFolder = _engine;
        // Binds port 0 to learn a free port, then releases it so the server can start on it.
        var url = LoopbackUrl();
        _server = WebApp.Start<Startup>(url);
        // The cookie container carries the session cookie from the login to later requests.
        _client = new HttpClient(new HttpClientHandler { CookieContainer = new CookieContainer() }) { BaseAddress = new Uri(url) };
    }

    public void Dispose()
    {
        _client.Dispose();
        _server.Dispose();
        Directory.SetCurrentDirectory(_directory);
        Directory.Delete(_work, true);
    }

    private static string LoopbackUrl()
    {
        var listener = new TcpListener(IPAddress.Loopback, 0);
        listener.Start();
        var port = ((IPEndPoint)listener.LocalEndpoint).Port;
        listener.Stop();
        return "http://127.0.0.1:" + port;
    }

    /// <summary>
    /// A body is always sent, empty by default.
    /// </summary>
    private HttpResponseMessage Send(HttpMethod method, string path, string body = "") =>
        _client.SendAsync(new HttpRequestMessage(method, path) { Content = new StringContent(body) }).Result;

    private string Read(HttpMethod method, string path) => Send(method, path).Content.ReadAsStringAsync().Result;

    /// <summary>
    /// Returns the raw body, which is "true" or "false".
    /// </summary>
    private string LogIn(string password) =>
        _client.PostAsync("/api/login", new FormUrlEncodedContent(new Dictionary<string, string> { ["username"] = "cyretor", ["password"] = password })).Result.Content.ReadAsStringAsync().Result;

    private void LogIn() => Assert.Equal("true", LogIn("<PASSWORD>"));

    [Fact]
    public void TrayServesTheWebAppUntilExit()
    {
        // Url is static and must be set before the context is built.
        var url = ProgramContext.Url = LoopbackUrl();
        var tray = new ProgramContext();
        Func<bool> serving = () =>
        {
            // "Serving" means loginStatus answers "false" (not logged in); any WebException counts
            // as not serving.
            try { return new WebClient().DownloadString(url + "/api/loginStatus") == "false"; }
            catch (WebException) { return false; }
        };
        Assert.NotNull(tray.Icon.Icon);
        Assert.True(serving());

        tray.Icon.ContextMenu.MenuItems.Cast<MenuItem>().Single(m => m.Text == "Exit").PerformClick();
        // Pumps messages for up to 5 s until the app stops answering.
        Assert.True(SpinWait.SpinUntil(() => { Application.DoEvents(); return !serving(); }, 5000));
    }

    [Fact]
    public void PagesGetTheIndexAndErrorsAJsonBody()
    {
        // Unknown pages and unknown api paths both get the index page, whose text contains
        // "/api/".
        Assert.Contains("/api/", Read(HttpMethod.Get, "/some/page"));
        Assert.Contains("/api/", Read(HttpMethod.Get, "/api/unknown"));

        LogIn();
        var response = Send(HttpMethod.Put, "/api/engine/file/missing.cfg");
        Assert.Equal(HttpStatusCode.InternalServerError, response.StatusCode);
        Assert.Equal("{\"Message\":\"Cannot overwrite file that does not exist\"}", response.Content.ReadAsStringAsync().Result);
        Assert.Equal("*", response.Headers.GetValues("Access-Control-Allow-Origin").Single());
    }

    [Fact]
    public void LoginRefusesAWrongPasswordAndKeepsTheUserInTheSession()
    {
        Assert.Equal("false", LogIn("wrong"));
        Assert.Equal("false", Read(HttpMethod.Get, "/api/loginStatus"));
        LogIn();
        Assert.Equal("true", Read(HttpMethod.Get, "/api/loginStatus"));
    }

    [Fact]
    public void UploadOverwritesAnEngineFileOnceLoggedIn()
    {
        var file = Path.Combine(_engine, "settings.cfg");
        File.WriteAllText(file, "old");
        Assert.Equal(HttpStatusCode.Unauthorized, Send(HttpMethod.Put, "/api/engine/file/settings.cfg", "new").StatusCode);

        LogIn();
        Assert.Equal(HttpStatusCode.OK, Send(HttpMethod.Put, "/api/engine/file/settings.cfg", "new").StatusCode);
        Assert.Equal("new", File.ReadAllText(file));
    }

    [Fact]
    public void BackupLeavesOutLogBackupAndOutputCache()
    {
        // Creates one file each under Data, Log, BACKUP and OutputCache. Only the Data file may
        // appear in the zip, under the "engine/" prefix.
        foreach (var file in new[] { "Data/keep.txt", "Log/a.log", "BACKUP/b.bak", "OutputCache/t1/c.xml" })
        {
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(_engine, file)));
            File.WriteAllText(Path.Combine(_engine, file), file);
        }
        LogIn();
        using (var zip = new ZipArchive(new MemoryStream(_client.GetByteArrayAsync("/api/engine/backup").Result)))
            Assert.Equal(new[] { "engine/Data/keep.txt" }, zip.Entries.Select(e => e.FullName));
    }

    [Fact]
    public void HmiIsReportedRefusedASecondStartAndStopped()
    {
        // A running process named SeldaVex: a copy of sleep.
        var hmi = Path.Combine(_engine, "SeldaVex");
        // /bin/sleep exists only on Unix-like systems. The copy's file name is the process name
        // the service looks for.
        File.Copy("/bin/sleep", hmi);
        Process.Start(hmi, "60");
        Func<string> status = () => Read(HttpMethod.Get, "/api/engine/status_hmi");

        LogIn();
        Assert.Equal("true", status());
        // A second start gets a JSON message body, read here as plain text.
        Assert.Equal("{\"Message\":\"SeldaVex is already running\"}", Read(HttpMethod.Post, "/api/engine/start_hmi"));
        Assert.Equal(HttpStatusCode.OK, Send(HttpMethod.Post, "/api/engine/kill_hmi").StatusCode);
        Assert.Equal("false", status());
    }
}
