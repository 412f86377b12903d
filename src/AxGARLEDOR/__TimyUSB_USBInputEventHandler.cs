/*
 * Declares a handler signature that takes a sender object and an __TimyUSB_USBInputEvent argument.
 */
using System;

namespace AxGARLEDOR
{
    public delegate void __TimyUSB_USBInputEventHandler(Object sender, __TimyUSB_USBInputEvent e);
}
