/*
 * Pairs an integer code with a text string; the constructor copies both arguments as given into
 * public, writable fields.
 */
namespace AxGARLEDOR
{
    public class __TimyUSB_ErrorInternalEvent
    {
        public int code;
        public string text;

        public __TimyUSB_ErrorInternalEvent(int code, string text)
        {
            this.code = code;
            this.text = text;
        }
    }
}
