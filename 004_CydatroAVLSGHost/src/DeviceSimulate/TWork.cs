/*
 * Abstract unit of simulated work: it exposes its work type and a status that outside code may
 * change, and subclasses implement DoWork.
 */
namespace Cydatro.AVLS.GHost.DeviceSimulate
{
    public abstract class TWork
    {
        protected EWorktype FWorktype;
        protected EWorkStatus FWorkStatus;

        public EWorktype Worktype
        {
            get { return FWorktype; }
        }

        public EWorkStatus WorkStatus
        {
            get { return FWorkStatus; }
            set { FWorkStatus = value; }
        }

        public abstract bool DoWork();
    }
}
