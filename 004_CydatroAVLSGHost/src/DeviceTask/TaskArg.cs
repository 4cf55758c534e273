/*
 * Base for arguments that describe a task; subclasses set FTaskType in their constructors.
 */
namespace Cydatro.AVLS.GHost.DeviceTask
{
    public abstract class TaskArg
    {
        protected ETaskType FTaskType;

        public ETaskType TaskType
        {
            get { return FTaskType; }
        }
    }
}
