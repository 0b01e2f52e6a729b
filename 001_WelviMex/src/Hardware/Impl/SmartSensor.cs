/*
 * Reads a group of one or three sensor cells through a single bus device shared by every sensor,
 * and lets subclasses turn a cell's signed reading into a metric. Setup runs once to discard
 * warm-up reads. Acquire then clears the readings, sends one bus command per sample and processes
 * each buffer before value, valid and metric are read. alignOnCell uses these readings to drive a
 * stepper motor in a closed loop.
 */
using System;
using ATBLib;
using MidaTra;
using MidaTra.Exceptions;
using System.Windows.Forms;

namespace WelviMex.Hardware.Impl
{
    public abstract class SmartSensor : ISmartSensor
    {
        private const int SENSOR_ADDRESS = 16;
        /// <summary>
        /// This field is static, so all sensors share one device at bus address 16.
        /// </summary>
        private static IATBDevice sensorDevice = MidatraModules.Instance.CreateDeviceForAldetia("Generic", string.Empty, SENSOR_ADDRESS);
        private bool[] cellReverses;
        private SmartCellReading[] cellReadings;
        private int nbsamp;
        /// <summary>
        /// For three cells, ind[k] is the index of the cell with the k-th smallest channel.
        /// </summary>
        private int[] ind;

        public abstract double metric(int n);

        public abstract bool InLinearRange(int n);

        public int[] CellChannels { get; }

        public SmartSensor(int[] chans, bool[] revs, int fs)
        {
            CellChannels = chans;
            cellReverses = revs;
            cellReadings = new SmartCellReading[chans.Length];
            for (int index = 0; index < cellReadings.Length; ++index)
                cellReadings[index] = new SmartCellReading();
            // ind is set only when all three channels differ. Example: channels {5,2,9} match the
            // {1,0,2} case, so cell 1 (channel 2) gets the reply's tag, cell 0 the high half and
            // cell 2 the low half.
            if (cellReadings.Length == 3)
            {
                if (CellChannels[2] < CellChannels[0] && CellChannels[0] < CellChannels[1])
                    ind = new int[3] { 2, 0, 1 };
                else if (CellChannels[2] < CellChannels[1] && CellChannels[1] < CellChannels[0])
                    ind = new int[3] { 2, 1, 0 };
                else if (CellChannels[0] < CellChannels[2] && CellChannels[2] < CellChannels[1])
                    ind = new int[3] { 0, 2, 1 };
                else if (CellChannels[1] < CellChannels[2] && CellChannels[2] < CellChannels[0])
                    ind = new int[3] { 1, 2, 0 };
                else if (CellChannels[0] < CellChannels[1] && CellChannels[1] < CellChannels[2])
                    ind = new int[3] { 0, 1, 2 };
                else if (CellChannels[1] < CellChannels[0] && CellChannels[0] < CellChannels[2])
                    ind = new int[3] { 1, 0, 2 };
            }
            // Twice fs plus one, so fs = 5 gives 11 reads per Acquire().
            nbsamp = fs * 2 + 1;
        }

        public bool valid(int n) => cellReadings[n].valid;

        public int value(int n)
        {
            var @value = cellReadings[n].value;
            return cellReverses[n] ? -@value : @value;
        }

        public void Acquire() => Acquire(nbsamp, 1);

        public void Acquire(int samples, int nbforaverage)
        {
            foreach (var cellReading in cellReadings)
                cellReading.Clear();
            for (int index = 0; index < samples; ++index)
                ReadCells();
            foreach (var cellReading in cellReadings)
                cellReading.Process(nbforaverage);
        }

        /// <summary>
        /// The five reads are cleared afterwards, so their values never reach a later Acquire.
        /// </summary>
        public void Setup()
        {
            for (int index = 0; index < 5; ++index)
                ReadCells();
            foreach (var cellReading in cellReadings)
                cellReading.Clear();
        }

        private unsafe void ReadCells()
        {
            int data;
            if (GlobalConfiguration.Instance.SmartProxy)
            {
                // In proxy mode the top byte is set, and each channel number fills one byte from
                // the lowest up; channels 3 and 7 give 0xFF000703.
                data = -16777216;
                int shift = 0;
                foreach (int cellChannel in CellChannels)
                {
                    data += cellChannel << shift;
                    shift += 8;
                }
            }
            else
            {
                data = 0;
                foreach (var cellChannel in CellChannels)
                    data |= 1 << cellChannel - 1;
            }
            var executeResult = 0;
            sensorDevice.ExecuteLE(1, data, ref executeResult);
            ATBRsp* response;
            sensorDevice.ResponsePtr(new IntPtr(&response));
            switch (cellReadings.Length)
            {
                case 1:
                    cellReadings[0].push((*response).TAG);
                    break;
                // Three cells share one reply: the tag and the upper and lower 16-bit halves of
                // DAT, each taken as a signed short, go to the cells in ascending channel order.
                // Other cell counts store nothing.
                case 3:
                    cellReadings[ind[0]].push((*response).TAG);
                    cellReadings[ind[1]].push((short)((*response).DAT >> 16));
                    cellReadings[ind[2]].push((short)((*response).DAT & 65535));
                    break;
            }
        }

        /// <summary>
        /// Moves the motor until the first cell's metric is within ±0.05. Returns true then, or
        /// when the step halves down to zero, and false once GoToRelative refuses a move. Each pass
        /// averages 12 samples in groups of 6, and the correction is 0.8 × metric × ech, truncated.
        /// A sign change halves and reverses the step; a smaller correction replaces the step.
        /// Example with ech 100: metric 0.5 gives step 40, then metric −0.2 gives −16, the step
        /// becomes −20 and then −16.
        /// </summary>
        public bool alignOnCell(IStepper mot, double ech)
        {
            var step = 0;
            mot.ReadDevice();
            do
            {
                Acquire(12, 6);
                var measure = metric(0);
                if (!(Math.Abs(measure) > 0.05))
                    return true;
                var correction = (int)(measure * ech * 0.8);
                if (step != 0 && Math.Sign(correction) * Math.Sign(step) < 0)
                {
                    step = -step / 2;
                    if (step == 0)
                        return true;
                }
                if (step == 0 || Math.Abs(correction) < Math.Abs(step))
                    step = correction;
            }
            while (mot.GoToRelative(step, 0));
            return false;
        }
    }
}
