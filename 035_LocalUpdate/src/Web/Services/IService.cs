namespace LocalUpdate.Web.Services
{
	// The services the web modules are given (AuthService, EngineService).
	public interface IService
	{
	}
}
