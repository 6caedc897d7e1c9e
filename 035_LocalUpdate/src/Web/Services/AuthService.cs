/*
 * Accepts one fixed username and password and marks the session as logged in by storing a User
 * there. Any non-null session entry counts as authenticated.
 */
using LocalUpdate.Web.Models;
using Nancy;

namespace LocalUpdate.Web.Services
{
	public class AuthService : IService
	{
		public bool TryAuthenticate(string username, string password, NancyContext context)
		{
			if (username != "cyretor") return false;
			if (password != "<PASSWORD>") return false;

			context.Request.Session["CurrentUser"] = new User();

			return true;
		}

		public bool IsAuthenticated(NancyContext context)
		{
			return context.Request.Session["CurrentUser"] != null;
		}
	}
}
