/*
 * A Nancy status-code handler that answers every 404 with the embedded Index.html, so the client
 * page can handle unknown routes. If that file is absent, the 404 response is left as it is.
 */
using Nancy;
using Microsoft.Owin.FileSystems;
using Nancy.Responses;
using Nancy.ViewEngines;
using Nancy.ErrorHandling;

namespace LocalUpdate.Web.Modules
{
	public class NotFoundModule : DefaultViewRenderer, IStatusCodeHandler
	{
		private IFileSystem _fileSystem;

		public NotFoundModule(IFileSystem fileSystem, IViewFactory factory)
		: base(factory) 
		{
			_fileSystem = fileSystem;
		}

		public bool HandlesStatusCode(HttpStatusCode statusCode, NancyContext context)
		{
			return statusCode == HttpStatusCode.NotFound;
		}

		public void Handle(HttpStatusCode statusCode, NancyContext context)
		{
			IFileInfo fileInfo;
			if(_fileSystem.TryGetFileInfo("Index.html", out fileInfo))
			{
				context.Response = new StreamResponse(() =>
				{
					// The resource stream is opened only when the response body is written.
					return fileInfo.CreateReadStream();
				}, MimeTypes.GetMimeType(fileInfo.Name));
			}
		}
	}
}
