/*
 * Bundles a cell count, a file name, three motor positions and a CellValues store that keeps the
 * channel, validity flag and value of three indexed cells.
 */
namespace WelviMex
{
    public class CellValues
    {
        private readonly Cell[] _channel = new Cell[3];

        /// <summary>
        /// i must be 0, 1 or 2; any other index throws IndexOutOfRangeException.
        /// </summary>
        public void Set(int i, int channel, bool ok, double value)
        {
            _channel[i].Channel = channel;
            _channel[i].Valid = ok;
            _channel[i].Value = value;
        }

        public Cell Get(int i)
        {
            return _channel[i];
        }
    }

    public class CalibrationProgressContext
    {
        public int Ncell;
        public string Fil;
        public int PosMoteur1 { get; set; }
        public int PosMoteur2 { get; set; }
        public int PosMoteur3 { get; set; }
        public CellValues CyAlignStatus = new CellValues();

    }
}
