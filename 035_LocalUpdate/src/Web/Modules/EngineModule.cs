/*
 * HTTP endpoints under /api/engine. They overwrite files in the engine folder, return a zip backup
 * of it, and start, stop or check two fixed processes. The Before hook returns 401 when the
 * session has no user, so no handler runs in that case. Exceptions from the service reach the
 * bootstrapper's error pipeline, which returns them as JSON 500 responses.
 */
using System.IO;
using System.Security.Principal;
using LocalUpdate.Web.Services;
using Nancy;
using Nancy.Extensions;
using Nancy.ModelBinding;

namespace LocalUpdate.Web.Modules
{
	public class EngineModule : NancyModule
	{
		private readonly AuthService _authService;
		private readonly EngineService _engineService;

		public EngineModule(AuthService authService, EngineService engineService)
			: base("/api/engine")
		{
			_authService = authService;
			_engineService = engineService;

			Before += ctx => _authService.IsAuthenticated(ctx) ? null : new Response { StatusCode = HttpStatusCode.Unauthorized };

			Put["/file/{filename}"] = PutFile;
			Get["/backup"] = GetBackup;

			Post["/kill_hmi"] = PostKillHmi;
			Post["/start_hmi"] = PostStartHmi;
			Post["/kill_engine"] = PostKillEngine;
			Post["/start_engine"] = PostStartEngine;

			Get["/status_hmi"] = _ => _engineService.GetProcessIsRunning(EngineService.HmiName);
			Get["/status_engine"] = _ => _engineService.GetProcessIsRunning(EngineService.EngineName);
		}

		public object PutFile(dynamic parameters)
		{
			using (var memoryStream = new MemoryStream())
			{
				// The whole body is buffered first, so the target file is replaced in a single
				// write.
				Request.Body.CopyTo(memoryStream);
				_engineService.UploadFile(parameters.filename, memoryStream.ToArray());
				return HttpStatusCode.OK;
			}
		}

		public object GetBackup(dynamic _)
		{
			// Each request builds a new archive named by the current minute and sends it back as a
			// file.
			var fileName = _engineService.GetArchiveFromDirectory(EngineService.EngineFolder);
			var contentType = MimeTypes.GetMimeType(fileName);
			return Response.AsFile(fileName, contentType);
		}

		public object PostKillHmi(dynamic _)
		{
			_engineService.StopProcess(EngineService.HmiName);
			return HttpStatusCode.OK;
		}

		public object PostStartHmi(dynamic _)
		{
			_engineService.StartProcess(EngineService.HmiPath);
			return HttpStatusCode.OK;
		}

		public object PostKillEngine(dynamic _)
		{
			_engineService.StopProcess(EngineService.EngineName);
			return HttpStatusCode.OK;
		}

		public object PostStartEngine(dynamic _)
		{
			_engineService.StartProcess(EngineService.EnginePath);
			return HttpStatusCode.OK;
		}
	}
}
