/*
 * Holds CRC error counts per port and cable. The cable counts are read relative to a stored zero
 * base, so a reset leaves the raw counter untouched.
 */
namespace WmuxBusinessLogic
{
    public class CrcDataHolder
    {
        private int _oduCableCrcErrors;
        private int _iduCableCrcErrors;

        public int Lan1CrcErrors { get; set; }
        public int Lan2CrcErrors { get; set; }
        public int SfpCrcErrors { get; set; }

        public int IduCableCrcErrors
        {
            // For example, raw 150 with base 100 reads 50. Setting the base to the current raw
            // value makes it read 0.
            get { return _iduCableCrcErrors - IduCableErrorsZeroBase; }
            set { _iduCableCrcErrors = value; }
        }

        public int OduCableCrcErrors
        {
            get { return _oduCableCrcErrors - OduCableErrorsZeroBase; }
            set { _oduCableCrcErrors = value; }
        }

        public int OduCableErrorsZeroBase { get; set; }
        public int IduCableErrorsZeroBase { get; set; }
    }
}
