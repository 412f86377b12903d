/*
 * Holds one string, set by the constructor, in a public field.
 */
namespace AxGARLEDOR
{
    public class __TimyUSB_MessageEvent
    {
        public string text;
        public __TimyUSB_MessageEvent(string text)
        {
            this.text = text;
        }
    }
}
