/*
 * Wraps one laser head (created as head 1 of a given kind) and a single-cell smart sensor as a
 * linearization device. Init brings the head online by homing it and setting its encoder origin,
 * and alignOnCell then servos the rail until the sensor's metric offset is within 0.05.
 * Linearizer950 and Linearizer700 differ only in head kind, sensor type, sensor direction and
 * HalfCellLength.
 */
using WelviMex.Hardware.Impl;
using WelviMex.BObjects;
using System;

namespace WelviMex.Hardware
{
    class Linearizer
    {
        /// <summary>
        /// Cell 3 is the only channel, so every reading uses index 0.
        /// </summary>
        const int SENSOR_CELL_ID = 3;
        ILaserHead hitAxis;
        ISmartSensor smartSens;
        public bool valid { get { return smartSens.valid(0); } }
        public int value { get { return smartSens.value(0); } }

        public double XMaxMetric { get { return hitAxis.XMaxMetric; } }
        public double XMinMetric { get { return hitAxis.XMinMetric; } }
        public double readXMetric() { return hitAxis.readXMetric(); }
        public virtual double HalfCellLength { get { return 1; } }

        public void readSensor()
        {
            smartSens.Acquire(5, 2);
        }

        protected void Build(string kind, bool sensdir, bool psdcell)
        {
            // psdcell picks a PSDSmartSensor, otherwise a CELLSmartSensor; both get the one cell
            // id and its direction flag.
            hitAxis = LaserHeadFactory.CreateInstance(1, kind);
            hitAxis.CreateSteppers();
            if (psdcell)
                smartSens = new PSDSmartSensor(new[] { SENSOR_CELL_ID }, new[] { sensdir }, 5);
            else
                smartSens = new CELLSmartSensor(new[] { SENSOR_CELL_ID }, new[] { sensdir }, 5);
        }
        public bool isOnline { get { return (hitAxis != null && hitAxis.OnLine); } }

        public void Park()
        { 
            // Parks only a head that is online, still detected on its rail and in open-loop mode;
            // any exception from Park is dropped.
            if ( hitAxis != null && hitAxis.OnLine && hitAxis.DetectHeadRail(false) && hitAxis.Translation.Mode == ATBLib.SDRVMode.MODE_OPENLOOP)
                try { hitAxis.Park(); }catch(Exception) { }
        }

        public  void gotoMiddle()
        {
            // pointe vers le milieu de la course
            hitAxis.moveToMechanicalZero(false);
        }

        public bool XMoveMetricOpenLoopNoWait(double p, WaitingCallbackDelegate cback)
        {
            return hitAxis.XMoveMetricOpenLoopNoWait(p, cback);
        }

        public void WaitDone(WaitingCallbackDelegate cback)
        {
            hitAxis.Translation.WaitDone(cback);
        }

        internal bool Init()
        {
            try
            {
                // The full setup runs only when the head is not online or not in open-loop mode,
                // so Init on a ready head just confirms the rail and returns true. The order is
                // stepper modes, stepper init, homing start, wait for home, encoder origin, then
                // Online. When no rail is detected, an error box is shown and false returned.
                if (hitAxis.DetectHeadRail(false))
                {
                    if (hitAxis.StatutTete != StatutTeteEnum.Online || hitAxis.Translation.Mode != ATBLib.SDRVMode.MODE_OPENLOOP)
                    {
                        hitAxis.InitSteppersMode();
                        hitAxis.InitAllSteppers();
                        hitAxis.StartSearchingMechanicalHome(true);
                        hitAxis.WaitMechanicalHome();
                        hitAxis.InitEncoder();
                        hitAxis.StatutTete = StatutTeteEnum.Online;
                    }
                    return true;
                }
                else
                    System.Windows.Forms.MessageBox.Show(WelviMex.Properties.Messages.Err_nodevice, WelviMex.Properties.Messages.TagSys_Etalonneur, System.Windows.Forms.MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                // After any exception the message is shown and hitAxis discarded, so isOnline
                // becomes false and Park does nothing.
                System.Windows.Forms.MessageBox.Show(ex.Message, WelviMex.Properties.Messages.TagSys_Etalonneur, System.Windows.Forms.MessageBoxButtons.OK);
                hitAxis = null;
            }
            return false;

        }

        public bool VerifyPID()
        {
            return hitAxis.TestType();
        }
        
        internal bool Trouve(bool restart)
        {
            return true;
        }

        /// <summary>
        /// A scan is needed when one quick acquisition gives no valid reading on channel 0.
        /// </summary>
        public bool CheckIfScanNeeded()
        {
            smartSens.Acquire(1, 1);
            return !smartSens.valid(0);
        }

        /// <summary>
        /// Each pass reads the metric offset and stops once |offset| ≤ 0.05. The step is 80% of the
        /// offset in rail steps, truncated; with TranslationScale 131.23, an offset of 0.5 gives
        /// 52. On a sign flip, the last step is reversed and halved (52 → −26), then replaced by
        /// the new step if smaller: an offset of −0.2 gives −20. Returns true on convergence or
        /// when halving reaches 0, and false when a GoToRelative fails.
        /// </summary>
        internal bool alignOnCell()
        {
            int dep = 0;
            hitAxis.Translation.ReadDevice();
            do
            {
                smartSens.Acquire(12, 6);
                var mparcell = smartSens.metric(0);
                if (Math.Abs(mparcell) > 50e-3)
                {
                    int newdep = (int)(mparcell * hitAxis.TranslationScale * 0.8);
                    if (dep != 0 && Math.Sign(newdep) * Math.Sign(dep) < 0)
                    {
                        dep = -dep / 2;
                        if (dep == 0)
                            return true;
                    }
                    if (dep == 0 || Math.Abs(newdep) < Math.Abs(dep))
                        dep = newdep;
                }
                else
                    return true;
            } while (hitAxis.Translation.GoToRelative(dep, 0));

            return false;
        }
    }

    class Linearizer950 : Linearizer
    {
        internal Linearizer950()
        {
            Build("E950", false, true);
        }
        public override double HalfCellLength { get { return 3; } }
    }

    class Linearizer700 : Linearizer
    {
        internal Linearizer700()
        {
            Build("E", true, false);
        }
        public override double HalfCellLength { get { return 20; } }
    }
}
