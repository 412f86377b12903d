/*
 * Declares the handler signature: a sender object plus an __TimyUSB_ErrorEvent holding code and
 * text.
 */
using System;

namespace AxGARLEDOR
{
    public delegate void __TimyUSB_ErrorEventHandler(Object sender, __TimyUSB_ErrorEvent e);
}
