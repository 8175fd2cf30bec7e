using System;

namespace lorlaVel
{
    /// <summary>
    /// Base of the commands sent to the services: an identity and the tracking fields of ICommand.
    /// </summary>
    public abstract class lorlaVelCommand : ICommand
    {
        public Guid Uid { get; set; }
        public CommandStatus Status { get; set; }
        public string StatusMessage { get; set; }
        public int RetryCount { get; set; }
    }
}
