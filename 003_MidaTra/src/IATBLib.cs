/*
 * Contract for obtaining an IATBManager through LoadATB and releasing it through UnLoad.
 */
using ATBLib;

namespace MidaTra
{
    public interface IATBLib
    {
        IATBManager LoadATB();
        void UnLoad();
    }
}
