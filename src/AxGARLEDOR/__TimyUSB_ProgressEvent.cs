/*
 * Pairs a byte count with a maximum byte count; the constructor stores both integers as given,
 * with no range check between them.
 */
namespace AxGARLEDOR
{
    public class __TimyUSB_ProgressEvent
    {
        public int numBytes;
        public int maxNumBytes;

        public __TimyUSB_ProgressEvent(int numBytes, int maxNumBytes)
        {
            this.numBytes = numBytes;
            this.maxNumBytes = maxNumBytes;
        }
    }
}
