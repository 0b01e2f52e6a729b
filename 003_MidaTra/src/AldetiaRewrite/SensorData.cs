/*
 * Decodes raw 16-bit sensor words into an ok flag, a signed reading and its magnitude, and feeds
 * each valid reading into a moving-average filter exposed as Filtered. Reset clears the state and
 * sets the window. An invalid word clears only Ok and leaves Dif, Abs and the filter as they were.
 */
using System;

namespace MidaTra.AldetiaRewrite
{
    public class SensorData
    {
        public bool Ok { get; set; }

        public double Dif { get; set; }

        public double Abs { get; set; }

        public double Filtered
        {
            get
            {
                return this.mBuf.Value();
            }
        }

        /// <summary>
        /// Filtre
        /// </summary>
        private Mav mBuf = new Mav();

        public SensorData()
        {
            this.Reset(1);  // no filter
        }

        public void Reset(int size)
        {
            this.Ok = false;
            this.Dif = 0;
            this.Abs = 0;
            this.mBuf.Reset(size);
        }

        public void Set(ushort val, double k = 1.0)
        {
            //! bit 0 : cellule
            this.Ok = (val & 1) == 0;

            if (this.Ok)
            {
                // The word is reinterpreted as signed before the arithmetic shift drops the ok
                // bit, so 0xFFFC becomes -4 >> 1 = -2, then times k.
                short sval = (short)val;
                k *= sval >> 1;                  //! Valeur entiere retournee
                this.Dif = k;
                mBuf.Push(k);
                this.Abs = Math.Abs(this.Dif);
            }
        }

        public void Set(ushort val, bool rev)
        {
            double k = rev ? -1.0 : 1.0;
            this.Set(val, k);
        }
    }
}
