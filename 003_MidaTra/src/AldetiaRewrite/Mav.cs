/*
 * Keeps a fixed-width moving average of doubles using a running sum instead of re-adding the
 * queue. Push drops the oldest sample once the queue holds the window width, then divides by the
 * current count, so before the window fills the value is the mean of the samples so far. Reset
 * empties the state and sets the width, clamped to at least one.
 */
using System.Collections.Generic;
using System.Linq;

namespace MidaTra.AldetiaRewrite
{
    /// <summary>
    /// Simple Moving Average Filter Class
    /// </summary>
    internal class Mav
    {
        private int mSize;

        private double mSum;

        private double mValue;

        private Queue<double> mBuffer = new Queue<double>();

        /// <summary>
        /// Constructeur de la classe
        /// </summary>
        public Mav()
        {
            Reset(10);   // default window width
        }

        public int Size()
        {
            return this.mSize;
        }

        public int Count()
        {
            return this.mBuffer.Count;
        }

        public double Value()
        {
            return this.mValue;
        }

        public void Reset(int size = 0)
        {
            this.mBuffer.Clear();
            this.mValue = 0;
            this.mSum = 0;
            if (size < 1)
                this.mSize = 1;     // minimum window width
            else
                this.mSize = size;
        }

        public double Push(double newValue)
        {
            double oldValue = 0;

            if (this.mBuffer.Count == this.mSize)
                oldValue = this.mBuffer.Dequeue();

            this.mBuffer.Enqueue(newValue);
            this.mSum += newValue - oldValue;
            // Width 3, pushing 3, 6, 9, 12 gives 3, 4.5, 6, then 12 replaces 3 for a sum of 27 and
            // a value of 9.
            this.mValue = this.mSum / this.mBuffer.Count();

            return this.mValue;
        }
    }
}
