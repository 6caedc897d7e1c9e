/*
 * Exposes two session-based endpoints under /api: GET loginStatus reports whether the session
 * holds a user, and POST login passes the form's username and password to the shared auth service.
 */
using LocalUpdate.Web.Services;
using Nancy;

namespace LocalUpdate.App.Modules
{
	public class AuthModule : NancyModule
	{
		private readonly AuthService _authService;

		public AuthModule(AuthService authService)
			: base("/api")
		{
			_authService = authService;

			Get["/loginStatus"] = LoginStatus;
			Post["/login"] = Login;
		}

		public object LoginStatus(dynamic e)
		{
			return _authService.IsAuthenticated(Context);
		}

		public object Login(dynamic parameters)
		{
			return _authService.TryAuthenticate(Request.Form.username, Request.Form.password, Context);
		}
	}
}
