/*
 * Declares the handler signature: a sender object plus an __TimyUSB_ErrorInternalEvent with code
 * and text.
 */
using System;

namespace AxGARLEDOR
{
    public delegate void __TimyUSB_ErrorInternalEventHandler(Object sender, __TimyUSB_ErrorInternalEvent e);
}
