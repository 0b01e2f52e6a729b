/*
 * Collects raw cell samples and reduces them to one value with a validity flag and a spread. push
 * keeps only samples with bit 0 clear and stores them shifted right once, e.g. 10 → 5, while 11 is
 * dropped; Process then needs at least nbAveraged kept samples.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace WelviMex.Hardware
{
    class SmartCellReading
    {
        readonly List<int> _mBuffer = new List<int>();

        internal int value { get; private set; }
        internal double stddev { get; private set; }

        internal void push(short val)
        {
            if ((val & 1) == 0)
            {
                _mBuffer.Add(val >> 1);
            }
        }

        internal void Clear()
        {
            _mBuffer.Clear();
        }
        internal bool valid { get; private set; }

        private static double GetStandardDeviation(List<int> values)
        {
            //Compute the Average      
            double avg = values.Average();
            //Perform the Sum of (value-avg)^2      
            double sum = values.Sum(v => (v - avg) * (v - avg));
            //Put it all together      
            double l = (values.Count - 1);
            // Sample standard deviation over all kept samples, with an n − 1 divisor; fewer than
            // two samples give −1.
            return l>0 ? Math.Sqrt(sum / l) : -1;
        }

        internal void Process(int nbAveraged)
        {
            if (_mBuffer.Count >= nbAveraged)
            {
                valid = true;
                _mBuffer.Sort();
                // The sort stays in the buffer. With more samples than needed, the middle
                // nbAveraged are averaged and truncated: 7 samples with nbAveraged 3 average
                // indices 2–4. Otherwise the median is taken, the upper one for an even count.
                if (nbAveraged > 1 && _mBuffer.Count > nbAveraged)
                {
                    // average of 'nbAveraged' values in the middle of the buffer
                    value = (int)_mBuffer.GetRange((_mBuffer.Count - nbAveraged) / 2, nbAveraged).Average();
                }
                else
                {
                    // median value
                    value = _mBuffer[_mBuffer.Count / 2];
                }

                stddev = GetStandardDeviation(_mBuffer);
            }
            else
            {
                // With too few samples, value falls back to 2048 and stddev keeps its previous
                // result.
                valid = false;
                value = 2048;
            }
        }
    }

}
