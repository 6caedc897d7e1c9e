/*
 * OWIN setup. Each request passes through the single-page rewrite, then static files from embedded
 * resources, then Nancy. The bootstrapper enables in-process sessions and adds CORS headers to
 * every response. It also turns errors into JSON 500 responses and registers both services as
 * singletons along with the embedded file system.
 */
using System;
using System.IO;
using System.Text.RegularExpressions;
using LocalUpdate.Properties;
using LocalUpdate.Web.Services;
using LocalUpdate.Web.Utility;
using Microsoft.Owin;
using Microsoft.Owin.FileSystems;
using Microsoft.Owin.StaticFiles;
using Nancy;
using Nancy.Bootstrapper;
using Nancy.Owin;
using Nancy.Responses;
using Nancy.Session.InProc;
using Nancy.TinyIoc;
using Owin;

namespace LocalUpdate.Web
{
	public class StartupBootstrap : DefaultNancyBootstrapper
	{
		private byte[] _favIcon;
		private IFileSystem _fileSystem;

		protected override byte[] FavIcon
		{
			get
			{
				if (_favIcon == null)
				{
					using (var stream = new MemoryStream())
					{
						// The icon is built from the application icon on first use and cached.
						Resources.Icon.Save(stream);
						_favIcon = stream.ToArray();
					}
				}
				return _favIcon;
			}
		}

		public StartupBootstrap(IFileSystem fileSystem)
		{
			_fileSystem = fileSystem;
		}

		protected override void ApplicationStartup(TinyIoCContainer container, IPipelines pipelines)
		{
			base.ApplicationStartup(container, pipelines);
			InProcSessions.EnableInProcSessions(pipelines);

			pipelines.AfterRequest.AddItemToEndOfPipeline(ctx =>
			{
				ctx.Response
					.WithHeader("Access-Control-Allow-Origin", "*")
					.WithHeader("Access-Control-Allow-Methods", "POST,GET")
					.WithHeader("Access-Control-Allow-Headers", "Accept, Origin, Content-type");
			});

			pipelines.OnError.AddItemToEndOfPipeline((context, ex) => new JsonResponse(new { Message = ex.Message }, new DefaultJsonSerializer()).WithStatusCode(HttpStatusCode.InternalServerError));
		}

		protected override void ConfigureApplicationContainer(TinyIoCContainer container)
		{
			base.ConfigureApplicationContainer(container);

			container.Register<AuthService>().AsSingleton();
			container.Register<EngineService>().AsSingleton();
			// This registers the same file system instance so that NotFoundModule can be
			// constructed with it.
			container.Register(_fileSystem);
		}
	}

	public class Startup
	{
		public void Configuration(IAppBuilder app)
		{
			var fileSystem = new EmbeddedResourceFileSystem("LocalUpdate.Content");
			var bootstrap = new StartupBootstrap(fileSystem);

			// Matches paths that do not start with api and contain no dot that begins .js or .map.
			// /settings and /style.css are rewritten to /Index.html, while /api/login and
			// /app.js.map pass through unchanged.
			var pageRegex = new Regex(@"^(?![\\/]?api)[^\.]*(?:(?!\.js|\.map).)+$");
			app.UseSinglePage(pageRegex, "/Index.html");
			app.UseFileServer(new FileServerOptions { FileSystem = fileSystem, EnableDefaultFiles = true });
			app.UseNancy(new NancyOptions { Bootstrapper = bootstrap });
		}
	}
}
