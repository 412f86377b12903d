/*
 * Declares a handler signature that takes a sender object and an __TimyUSB_MessageEvent argument.
 */
using System;

namespace AxGARLEDOR
{
    public delegate void __TimyUSB_MessageEventHandler(Object sender, __TimyUSB_MessageEvent e);
}
