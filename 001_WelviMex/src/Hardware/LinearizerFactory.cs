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
                // Tries the 950 rig first and falls back to the 700 rig; the result is cached, but
                // it is cleared if neither answers.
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
                // The result of Init is not checked, so the cached linearizer may have a null
                // hitAxis.
                _lin.Init();
            }
            // Every call recentres the rig, including the ones that return the cached instance.
            _lin.gotoMiddle();
            return _lin;
        }
    }
}
