/*
 * This is the contract that ErrorConsumer calls for each error it consumes.
 */
namespace AlveZa.Redirect
{
    public interface IRedirectListener
    {
        void DirectedErrorReceived(DirectedError directedError);
    }
}
