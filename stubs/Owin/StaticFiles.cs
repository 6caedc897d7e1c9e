// Stand-in for Microsoft.Owin.FileSystems / Microsoft.Owin.StaticFiles (not served by the registry): files embedded in
// an assembly under a base namespace, and the middleware that serves them on GET.
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;
using System.Web;
using Microsoft.Owin;
using Microsoft.Owin.FileSystems;
using Microsoft.Owin.StaticFiles;

namespace Microsoft.Owin.FileSystems
{
	public interface IFileInfo
	{
		string Name { get; }
		Stream CreateReadStream();
	}

	public interface IFileSystem
	{
		bool TryGetFileInfo(string subpath, out IFileInfo fileInfo);
	}

	// The calling assembly's resources named baseNamespace + path (slashes as dots), matched ignoring case.
	public class EmbeddedResourceFileSystem : IFileSystem
	{
		private readonly Assembly _assembly;
		private readonly string _baseNamespace;

		[MethodImpl(MethodImplOptions.NoInlining)]
		public EmbeddedResourceFileSystem(string baseNamespace)
		{
			_assembly = Assembly.GetCallingAssembly();
			_baseNamespace = baseNamespace + ".";
		}

		public bool TryGetFileInfo(string subpath, out IFileInfo fileInfo)
		{
			var name = _baseNamespace + subpath.TrimStart('/').Replace('/', '.');
			var resource = _assembly.GetManifestResourceNames().FirstOrDefault(n => string.Equals(n, name, StringComparison.OrdinalIgnoreCase));
			fileInfo = resource == null ? null : new ResourceFile(_assembly, resource, Path.GetFileName(subpath));
			return fileInfo != null;
		}

		private class ResourceFile : IFileInfo
		{
			private readonly Assembly _assembly;
			private readonly string _resource;

			public ResourceFile(Assembly assembly, string resource, string name) { _assembly = assembly; _resource = resource; Name = name; }

			public string Name { get; }

			public Stream CreateReadStream() => _assembly.GetManifestResourceStream(_resource);
		}
	}
}

namespace Microsoft.Owin.StaticFiles
{
	public class FileServerOptions
	{
		public IFileSystem FileSystem { get; set; }
		public bool EnableDefaultFiles { get; set; }
	}

	internal class FileServerMiddleware : OwinMiddleware
	{
		private readonly FileServerOptions _options;

		public FileServerMiddleware(OwinMiddleware next, FileServerOptions options) : base(next) { _options = options; }

		public override Task Invoke(IOwinContext context)
		{
			var path = context.Request.Path.Value;
			// Only index.html is tried here. Katana's default files middleware also tries
			// default.htm, default.html and index.htm.
			if (_options.EnableDefaultFiles && path.EndsWith("/"))
				path += "index.html";

			IFileInfo file;
			// Only GET is served in this stub; Katana's static file middleware also answers HEAD.
			if (context.Request.Method != "GET" || !_options.FileSystem.TryGetFileInfo(path, out file))
				return Next.Invoke(context);

			context.Response.ContentType = MimeMapping.GetMimeMapping(file.Name);
			using (var stream = file.CreateReadStream())
				stream.CopyTo(context.Response.Body);
			return Task.CompletedTask;
		}
	}
}

namespace Owin
{
	public static class FileServerExtensions
	{
		public static IAppBuilder UseFileServer(this IAppBuilder app, FileServerOptions options) => app.Use(typeof(FileServerMiddleware), options);
	}
}
