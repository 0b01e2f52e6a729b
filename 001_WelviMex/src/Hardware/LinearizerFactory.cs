/*
 * Lazily builds and caches the single Linearizer: it tries the 950 device first and falls back to
 * the 700 one via VerifyPID, throws when neither answers, and initializes the chosen one. Every
 * call, cached or not, moves the head to mid-travel before returning it.
 */
using WelviMex.Properties;
using System;
using System.Windows.Forms;
namespace WelviMex.Hardware
{
    class LinearizerFactory
    {
        static Linearizer _lin;
        public static Linearizer getLinearizer()
        {
            if (_lin == null)
            {
                _lin = new Linearizer950();
                if(!_lin.VerifyPID())
                {
                    _lin = new Linearizer700();
                    if (!_lin.VerifyPID())
                    {
                        _lin = null;
                        throw new Exception("Linearization device not found");
                    }
                }
                // A failed Init is not cached, so the next call tries again.
                if (!_lin.Init())
                {
                    _lin = null;
                    throw new Exception(Messages.Err_notinit);
                }
            }
            _lin.gotoMiddle();
            return _lin;
        }
    }
}
