/*
 * Entity contract for commands: status, status message and a retry count.
 */
namespace lorlaVel
{
    public interface ICommand : IEntity
    {
        CommandStatus Status { get; set; }
        string StatusMessage { get; set; }
        int RetryCount { get; set; }
    }
}
