// Stand-in for Nancy's module, request and response types (Nancy is not served by the registry): routes with
// {parameters} per HTTP method, the module's Before hook, the request with its body and session, responses.
using System;
using System.Collections.Generic;
using System.Dynamic;
using System.IO;
using System.Text.RegularExpressions;
using Nancy.Extensions;
using Nancy.Responses;

namespace Nancy
{
	public abstract class NancyModule
	{
		internal readonly List<Route> Routes = new List<Route>();

		/// <summary>
		/// Only GET, POST and PUT route builders exist here, while Nancy's module also has Delete,
		/// Patch, Head and Options.
		/// </summary>
		protected NancyModule(string modulePath)
		{
			Get = new RouteBuilder("GET", modulePath, Routes);
			Post = new RouteBuilder("POST", modulePath, Routes);
			Put = new RouteBuilder("PUT", modulePath, Routes);
		}

		public RouteBuilder Get { get; }
		public RouteBuilder Post { get; }
		public RouteBuilder Put { get; }

		// Hooks run before the route; the first that returns a response answers instead of the route.
		public Func<NancyContext, Response> Before { get; set; }

		public NancyContext Context { get; set; }
		public Request Request => Context.Request;
		public ResponseFormatter Response { get; } = new ResponseFormatter();
	}

	public class RouteBuilder
	{
		private readonly string _method, _modulePath;
		private readonly List<Route> _routes;

		internal RouteBuilder(string method, string modulePath, List<Route> routes) { _method = method; _modulePath = modulePath; _routes = routes; }

		public Func<dynamic, object> this[string path]
		{
			set { _routes.Add(new Route(_method, _modulePath + path, value)); }
		}
	}

	internal class Route
	{
		public Route(string method, string path, Func<dynamic, object> action)
		{
			Method = method;
			Action = action;
			Pattern = path.ToRoutePattern();
		}

		public string Method { get; }
		public Regex Pattern { get; }
		public Func<dynamic, object> Action { get; }
	}

	public class NancyContext
	{
		public Request Request { get; set; }
		public Response Response { get; set; }
	}

	public class Request
	{
		public string Method { get; set; }
		public string Path { get; set; }
		public Stream Body { get; set; } = Stream.Null;
		public IDictionary<string, string> Cookies { get; } = new Dictionary<string, string>();
		public Session.Session Session { get; set; }

		// The body's form fields, read as Form.name.
		public dynamic Form => _form ?? (_form = new ModelBinding.FormFields(new StreamReader(Body).ReadToEnd()));
		private dynamic _form;
	}

	/// <summary>
	/// Only these four codes are named, whereas Nancy's enum names the full HTTP set, so any other
	/// code a response carries has no enum name here.
	/// </summary>
	public enum HttpStatusCode
	{
		OK = 200,
		Unauthorized = 401,
		NotFound = 404,
		InternalServerError = 500,
	}

	public class Response
	{
		public HttpStatusCode StatusCode { get; set; } = HttpStatusCode.OK;
		public string ContentType { get; set; } = "text/html";
		public IDictionary<string, string> Headers { get; } = new Dictionary<string, string>();
		public Action<Stream> Contents { get; set; } = stream => { };
	}

	public static class ResponseExtensions
	{
		public static Response WithHeader(this Response response, string header, string value)
		{
			response.Headers[header] = value;
			return response;
		}

		public static Response WithStatusCode(this Response response, HttpStatusCode statusCode)
		{
			response.StatusCode = statusCode;
			return response;
		}
	}

	/// <summary>
	/// AsFile opens the path as given, from the current directory. Nancy resolves it against the
	/// application root path and refuses files outside that root.
	/// </summary>
	public class ResponseFormatter
	{
		// A file by path (relative to the current directory), or 404 where there is none.
		public Response AsFile(string path, string contentType) =>
			File.Exists(path) ? new StreamResponse(() => File.OpenRead(path), contentType) : new Response { StatusCode = HttpStatusCode.NotFound };
	}

	public static class MimeTypes
	{
		public static string GetMimeType(string fileName) => System.Web.MimeMapping.GetMimeMapping(fileName);
	}
}

namespace Nancy.Extensions
{
	internal static class RouteExtensions
	{
		// "/login/{username}" matches "/login/x" and captures username = "x".
		public static Regex ToRoutePattern(this string path) =>
			new Regex("^" + Regex.Replace(Regex.Escape(path), @"\\\{(\w+)\}", "(?<$1>[^/]+)") + "/?$", RegexOptions.IgnoreCase | RegexOptions.ExplicitCapture);
	}
}

namespace Nancy.ModelBinding
{
	// The route's captured parameters, read as parameters.name (URL-decoded strings).
	internal class RouteParameters : DynamicObject
	{
		private readonly Match _match;

		public RouteParameters(Match match) { _match = match; }

		public override bool TryGetMember(GetMemberBinder binder, out object result)
		{
			var group = _match.Groups[binder.Name];
			result = group.Success ? Uri.UnescapeDataString(group.Value) : null;
			return true;
		}
	}

	// The fields of a form-encoded body, read as Form.name (URL-decoded strings, null where absent).
	internal class FormFields : DynamicObject
	{
		private readonly System.Collections.Specialized.NameValueCollection _fields;

		public FormFields(string body) { _fields = System.Web.HttpUtility.ParseQueryString(body); }

		public override bool TryGetMember(GetMemberBinder binder, out object result)
		{
			result = _fields[binder.Name];
			return true;
		}
	}
}

namespace Nancy.Session
{
	public class Session
	{
		private readonly Dictionary<string, object> _items = new Dictionary<string, object>();

		internal string Id { get; set; }
		internal int Count => _items.Count;

		public object this[string key]
		{
			get { object value; return _items.TryGetValue(key, out value) ? value : null; }
			set { _items[key] = value; }
		}
	}
}

namespace Nancy.Responses
{
	public class StreamResponse : Response
	{
		public StreamResponse(Func<Stream> source, string contentType)
		{
			ContentType = contentType;
			Contents = output => { using (var stream = source()) stream.CopyTo(output); };
		}
	}

	public class DefaultJsonSerializer
	{
		internal string Serialize(object model) => new System.Web.Script.Serialization.JavaScriptSerializer().Serialize(model);
	}

	public class JsonResponse : Response
	{
		public JsonResponse(object model, DefaultJsonSerializer serializer)
		{
			ContentType = "application/json; charset=utf-8";
			Contents = output =>
			{
				var bytes = System.Text.Encoding.UTF8.GetBytes(serializer.Serialize(model));
				output.Write(bytes, 0, bytes.Length);
			};
		}
	}
}
