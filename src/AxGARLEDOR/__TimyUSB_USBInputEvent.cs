/*
 * Holds one data string, set by the constructor, in a public field.
 */
namespace AxGARLEDOR
{
    public class __TimyUSB_USBInputEvent
    {
        public string data;
        public __TimyUSB_USBInputEvent(string data)
        {
            this.data = data;
        }
    }
}
