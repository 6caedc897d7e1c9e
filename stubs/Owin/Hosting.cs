// Stand-in for Owin / Microsoft.Owin / Microsoft.Owin.Hosting (not served by the registry): the app builder, the
// middleware base class, the request context and WebApp.Start, which serves the built chain over HttpListener.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading.Tasks;
using Microsoft.Owin;
using Owin;

namespace Owin
{
	public interface IAppBuilder
	{
		IAppBuilder Use(object middleware, params object[] args);
	}
}

namespace Microsoft.Owin
{
	public abstract class OwinMiddleware
	{
		protected OwinMiddleware(OwinMiddleware next) { Next = next; }

		protected OwinMiddleware Next { get; set; }

		public abstract Task Invoke(IOwinContext context);
	}

	public interface IOwinContext
	{
		OwinRequest Request { get; }
		OwinResponse Response { get; }
	}

	public struct PathString
	{
		public PathString(string value) { Value = value; }

		public string Value { get; }
	}

	public class OwinRequest
	{
		public string Method { get; set; }
		public PathString Path { get; set; }
		public NameValueCollection Headers { get; set; } = new NameValueCollection();
		public Stream Body { get; set; } = Stream.Null;
	}

	public class OwinResponse
	{
		public int StatusCode { get; set; } = 200;
		public string ContentType { get; set; }
		public NameValueCollection Headers { get; } = new NameValueCollection();
		/// <summary>
		/// The whole body is buffered here and sent with its length only after the chain returns.
		/// Katana's HttpListener host streams the body to the client as it is written.
		/// </summary>
		public Stream Body { get; } = new MemoryStream();
	}

	public class OwinContext : IOwinContext
	{
		public OwinRequest Request { get; } = new OwinRequest();
		public OwinResponse Response { get; } = new OwinResponse();
	}
}

namespace Microsoft.Owin.Hosting
{
	public static class WebApp
	{
		// Runs TStartup.Configuration on a new app builder and serves the chain it built at url (e.g. http://+:80).
		public static IDisposable Start<TStartup>(string url)
		{
			var builder = new AppBuilder();
			typeof(TStartup).GetMethod("Configuration").Invoke(Activator.CreateInstance<TStartup>(), new object[] { builder });
			var app = builder.Build();

			var listener = new HttpListener();
			listener.Prefixes.Add(url.TrimEnd('/') + "/");
			listener.Start();
			Task.Run(async () =>
			{
				while (listener.IsListening)
				{
					HttpListenerContext context;
					try { context = await listener.GetContextAsync(); }
					catch (Exception) { return; }
					Task.Run(() => Serve(app, context));
				}
			});
			return listener;
		}

		private static async Task Serve(OwinMiddleware app, HttpListenerContext listenerContext)
		{
			var request = listenerContext.Request;
			var context = new OwinContext();
			context.Request.Method = request.HttpMethod;
			context.Request.Path = new PathString(request.Url.AbsolutePath);
			context.Request.Headers = request.Headers;
			context.Request.Body = request.InputStream;
			try
			{
				await app.Invoke(context);
			}
			catch (Exception)
			{
				context = new OwinContext();
				context.Response.StatusCode = 500;
			}

			var response = listenerContext.Response;
			response.StatusCode = context.Response.StatusCode;
			if (context.Response.ContentType != null)
				response.ContentType = context.Response.ContentType;
			foreach (string name in context.Response.Headers)
				response.AppendHeader(name, context.Response.Headers[name]);
			var body = ((MemoryStream)context.Response.Body).ToArray();
			response.ContentLength64 = body.Length;
			response.OutputStream.Write(body, 0, body.Length);
			response.Close();
		}

		private class AppBuilder : IAppBuilder
		{
			private readonly List<Func<OwinMiddleware, OwinMiddleware>> _items = new List<Func<OwinMiddleware, OwinMiddleware>>();

			// middleware is an OwinMiddleware type, built with the next one and args.
			public IAppBuilder Use(object middleware, params object[] args)
			{
				// Only a middleware Type is accepted in this stub, and anything else fails the
				// cast. Katana's AppBuilder also takes delegates and instances.
				_items.Add(next => (OwinMiddleware)Activator.CreateInstance((Type)middleware, new object[] { next }.Concat(args).ToArray()));
				return this;
			}

			public OwinMiddleware Build()
			{
				OwinMiddleware app = new NotFound();
				for (var i = _items.Count - 1; i >= 0; i--)
					app = _items[i](app);
				return app;
			}
		}

		private class NotFound : OwinMiddleware
		{
			public NotFound() : base(null) { }

			public override Task Invoke(IOwinContext context)
			{
				context.Response.StatusCode = 404;
				return Task.CompletedTask;
			}
		}
	}
}
