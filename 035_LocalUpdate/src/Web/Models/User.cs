/*
 * A fixed user stored in the session on login, with a constant name and an empty claim list.
 */
using System.Collections.Generic;
using System.Security.Principal;

namespace LocalUpdate.Web.Models
{
	public class User
	{
		public string UserName
		{
			get { return "cyretor"; }
		}

		public IEnumerable<string> Claims
		{
			get { return new List<string>(); }
		}
	}
}
