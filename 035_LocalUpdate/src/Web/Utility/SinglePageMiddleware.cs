/*
 * OWIN middleware that rewrites the request path to a fixed page when the path matches a regex. It
 * always passes the request on, so later static-file middleware serves that page for client-side
 * routes.
 */
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using Microsoft.Owin;
using Owin;

namespace LocalUpdate.Web.Utility
{
	public class SinglePageMiddleware : OwinMiddleware
	{
		private readonly string _pagePath;
		private readonly Regex _pageRegex;

		public SinglePageMiddleware(OwinMiddleware next, Regex pageRegex, string pagePath)
			: base(next)
		{
			_pagePath = pagePath;
			_pageRegex = pageRegex;
		}

		public override async Task Invoke(IOwinContext ctx)
		{
			if (_pageRegex.IsMatch(ctx.Request.Path.Value))
			{
				ctx.Request.Path = new PathString(_pagePath);
			}

			await Next.Invoke(ctx);
		}
	}

	/// <summary>
	/// Extension methods for SinglePageMiddleware.
	/// </summary>
	public static class SinglePageMiddlewareAppBuilderExtensions
	{
		public static IAppBuilder UseSinglePage(this IAppBuilder app, Regex pageRegex, string pageFileName)
		{
			// app.Use passes the regex and file name to the constructor after the next middleware.
			return app.Use(typeof(SinglePageMiddleware), pageRegex, pageFileName);
		}
	}
}
