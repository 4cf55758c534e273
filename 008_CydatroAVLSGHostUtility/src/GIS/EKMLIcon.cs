/*
 * Numbers a small set of map marker icons, starting at one.
 */
namespace Cydatro.AVLS.GHost.Utility.GIS
{
    public enum EKMLIcon
    {
        man = 1,
        caution = 2,
        pushpin_yellow = 3,
        pushpin_green = 4,
        pushpin_red = 5
    }
}
