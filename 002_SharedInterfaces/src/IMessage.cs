/*
 * Declares one method through which an implementer receives a status message string.
 */
namespace SharedInterfaces
{
    public interface IMessage
    {
        void StatusMessage(string msg);
    }
}
