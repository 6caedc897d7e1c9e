// Stand-in for Nancy's bootstrapper, pipelines, TinyIoC container, status code handlers and view types (Nancy is not
// served by the registry). The bootstrapper finds the modules and status code handlers in the assemblies that use
// Nancy, builds them through the container per request and runs a request through hooks, route and handlers.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using Nancy.Bootstrapper;
using Nancy.ModelBinding;
using Nancy.ErrorHandling;
using Nancy.Responses;
using Nancy.TinyIoc;
using Nancy.ViewEngines;

namespace Nancy
{
	public class DefaultNancyBootstrapper
	{
		private readonly TinyIoCContainer _container = new TinyIoCContainer();
		private readonly Pipelines _pipelines = new Pipelines();
		private Type[] _modules, _statusCodeHandlers;

		/// <summary>
		/// FavIcon is null here unless a subclass overrides it, so a request for /favicon.ico falls
		/// through to the module routes. Nancy's own default is its built-in icon.
		/// </summary>
		protected virtual byte[] FavIcon => null;

		protected virtual void ConfigureApplicationContainer(TinyIoCContainer container) { }

		protected virtual void ApplicationStartup(TinyIoCContainer container, IPipelines pipelines) { }

		internal void Initialise()
		{
			var types = AppDomain.CurrentDomain.GetAssemblies()
				.Where(a => a.GetReferencedAssemblies().Any(r => r.Name == "Nancy"))
				.SelectMany(a => a.GetTypes()).Where(t => !t.IsAbstract).ToList();
			_modules = types.Where(t => typeof(NancyModule).IsAssignableFrom(t)).ToArray();
			_statusCodeHandlers = types.Where(t => typeof(IStatusCodeHandler).IsAssignableFrom(t)).ToArray();

			_container.Register<IViewFactory>(new DefaultViewFactory());
			ConfigureApplicationContainer(_container);
			ApplicationStartup(_container, _pipelines);
		}

		internal NancyContext Handle(Request request)
		{
			var context = new NancyContext { Request = request };
			try
			{
				context.Response = _pipelines.BeforeRequest.Select(hook => hook(context)).FirstOrDefault(r => r != null) ?? Route(context);
			}
			catch (Exception e)
			{
				context.Response = _pipelines.OnError.Select(hook => hook(context, e)).FirstOrDefault(r => r != null)
					?? new Response { StatusCode = HttpStatusCode.InternalServerError };
			}
			foreach (var hook in _pipelines.AfterRequest)
				hook(context);

			var statusCode = context.Response.StatusCode;
			// Every handler whose HandlesStatusCode is true runs here, in discovery order. Nancy
			// runs a single one, preferring a custom handler over its default handler, and no
			// default handlers for 404 or 500 pages exist in this stub.
			foreach (var handler in _statusCodeHandlers.Select(t => (IStatusCodeHandler)_container.Resolve(t)))
				if (handler.HandlesStatusCode(statusCode, context))
					handler.Handle(statusCode, context);
			return context;
		}

		private Response Route(NancyContext context)
		{
			var request = context.Request;
			if (request.Method == "GET" && request.Path == "/favicon.ico" && FavIcon != null)
				return new Response { ContentType = "image/x-icon", Contents = s => s.Write(FavIcon, 0, FavIcon.Length) };

			foreach (var module in _modules.Select(t => (NancyModule)_container.Resolve(t)))
			{
				// The first matching route wins, in module discovery order and then registration
				// order, whereas Nancy scores all candidate routes and picks the best match.
				foreach (var route in module.Routes.Where(r => r.Method == request.Method))
				{
					var match = route.Pattern.Match(request.Path);
					if (!match.Success)
						continue;

					module.Context = context;
					var before = module.Before?.GetInvocationList().Cast<Func<NancyContext, Response>>().Select(hook => hook(context)).FirstOrDefault(r => r != null);
					return before ?? ToResponse(route.Action(new RouteParameters(match)));
				}
			}
			return new Response { StatusCode = HttpStatusCode.NotFound };
		}

		// A route's result: a response, a bare status code, or a model sent as JSON.
		private static Response ToResponse(object result)
		{
			if (result is Response)
				return (Response)result;
			if (result is HttpStatusCode)
				return new Response { StatusCode = (HttpStatusCode)result };
			return new JsonResponse(result, new DefaultJsonSerializer());
		}
	}
}

namespace Nancy.Bootstrapper
{
	public interface IPipelines
	{
		Pipeline<Func<NancyContext, Response>> BeforeRequest { get; }
		Pipeline<Action<NancyContext>> AfterRequest { get; }
		Pipeline<Func<NancyContext, Exception, Response>> OnError { get; }
	}

	public class Pipeline<T> : List<T>
	{
		public void AddItemToEndOfPipeline(T item) => Add(item);
	}

	internal class Pipelines : IPipelines
	{
		public Pipeline<Func<NancyContext, Response>> BeforeRequest { get; } = new Pipeline<Func<NancyContext, Response>>();
		public Pipeline<Action<NancyContext>> AfterRequest { get; } = new Pipeline<Action<NancyContext>>();
		public Pipeline<Func<NancyContext, Exception, Response>> OnError { get; } = new Pipeline<Func<NancyContext, Exception, Response>>();
	}
}

namespace Nancy.TinyIoc
{
	// Registered types and instances; any other concrete type is built through its widest constructor.
	public class TinyIoCContainer
	{
		private readonly ConcurrentDictionary<Type, Func<object>> _factories = new ConcurrentDictionary<Type, Func<object>>();

		public RegisterOptions Register<T>() where T : class
		{
			// A plain Register<T>() here builds a new instance on every Resolve until AsSingleton
			// is called, unlike TinyIoC, where registering a concrete type this way gives a
			// singleton by default.
			_factories[typeof(T)] = () => Construct(typeof(T));
			return new RegisterOptions(this, typeof(T));
		}

		public void Register<T>(T instance) where T : class => _factories[typeof(T)] = () => instance;

		internal object Resolve(Type type)
		{
			Func<object> factory;
			return _factories.TryGetValue(type, out factory) ? factory() : Construct(type);
		}

		private object Construct(Type type)
		{
			var constructor = type.GetConstructors().OrderByDescending(c => c.GetParameters().Length).First();
			return constructor.Invoke(constructor.GetParameters().Select(p => Resolve(p.ParameterType)).ToArray());
		}

		public class RegisterOptions
		{
			private readonly TinyIoCContainer _container;
			private readonly Type _type;

			internal RegisterOptions(TinyIoCContainer container, Type type) { _container = container; _type = type; }

			public RegisterOptions AsSingleton()
			{
				var instance = new Lazy<object>(_container._factories[_type]);
				_container._factories[_type] = () => instance.Value;
				return this;
			}
		}
	}
}

namespace Nancy.ErrorHandling
{
	public interface IStatusCodeHandler
	{
		bool HandlesStatusCode(HttpStatusCode statusCode, NancyContext context);
		void Handle(HttpStatusCode statusCode, NancyContext context);
	}
}

namespace Nancy.ViewEngines
{
	// No views are rendered here: 035 derives from the renderer but calls none of its members.
	public interface IViewFactory { }

	internal class DefaultViewFactory : IViewFactory { }

	public class DefaultViewRenderer
	{
		public DefaultViewRenderer(IViewFactory factory) { }
	}
}
