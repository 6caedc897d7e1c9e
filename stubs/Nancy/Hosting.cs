// Stand-in for Nancy.Owin and Nancy.Session.InProc (not served by the registry): Nancy as the last OWIN middleware,
// and sessions kept in process memory under a cookie.
using System;
using System.Collections.Concurrent;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.Owin;
using Nancy.Bootstrapper;
using Owin;

namespace Nancy.Owin
{
	public class NancyOptions
	{
		public DefaultNancyBootstrapper Bootstrapper { get; set; }
	}

	public static class AppBuilderExtensions
	{
		public static IAppBuilder UseNancy(this IAppBuilder app, NancyOptions options) => app.Use(typeof(NancyMiddleware), options);
	}

	internal class NancyMiddleware : OwinMiddleware
	{
		private readonly DefaultNancyBootstrapper _bootstrapper;

		public NancyMiddleware(OwinMiddleware next, NancyOptions options) : base(next)
		{
			_bootstrapper = options.Bootstrapper;
			_bootstrapper.Initialise();
		}

		public override Task Invoke(IOwinContext context)
		{
			var request = new Request { Method = context.Request.Method, Path = context.Request.Path.Value, Body = context.Request.Body };
			foreach (var cookie in (context.Request.Headers["Cookie"] ?? "").Split(';').Select(c => c.Split(new[] { '=' }, 2)).Where(c => c.Length == 2))
				request.Cookies[cookie[0].Trim()] = cookie[1].Trim();

			var response = _bootstrapper.Handle(request).Response;
			context.Response.StatusCode = (int)response.StatusCode;
			context.Response.ContentType = response.ContentType;
			foreach (var header in response.Headers)
				context.Response.Headers[header.Key] = header.Value;
			response.Contents(context.Response.Body);
			return Task.CompletedTask;
		}
	}
}

namespace Nancy.Session.InProc
{
	public static class InProcSessions
	{
		private const string CookieName = "_nsid";
		private static readonly ConcurrentDictionary<string, Session> Sessions = new ConcurrentDictionary<string, Session>();

		// Before each request: the session of the request's cookie, or a new one; after it: a new session that holds
		// something is kept and its cookie sent.
		public static void EnableInProcSessions(IPipelines pipelines)
		{
			pipelines.BeforeRequest.AddItemToEndOfPipeline(ctx =>
			{
				string id;
				Session session;
				ctx.Request.Session = ctx.Request.Cookies.TryGetValue(CookieName, out id) && Sessions.TryGetValue(id, out session) ? session : new Session();
				return null;
			});
			pipelines.AfterRequest.AddItemToEndOfPipeline(ctx =>
			{
				var session = ctx.Request.Session;
				if (session == null || session.Id != null || session.Count == 0)
					return;
				session.Id = Guid.NewGuid().ToString("N");
				Sessions[session.Id] = session;
				ctx.Response.WithHeader("Set-Cookie", CookieName + "=" + session.Id + "; path=/; HttpOnly");
			});
		}
	}
}
