/*
 * Bundles an integer code with its text; the constructor stores both arguments unchanged in public
 * fields.
 */
namespace AxGARLEDOR
{
    public class __TimyUSB_ErrorEvent
    {
        public int code;
        public string text;

        public __TimyUSB_ErrorEvent(int code, string text)
        {
            this.code = code;
            this.text = text;
        }
    }
}
