/*
 * Declares the handler signature: a sender object plus an __TimyUSB_ProgressEvent with both byte
 * counts.
 */
using System;

namespace AxGARLEDOR
{
    public delegate void __TimyUSB_ProgressEventHandler(Object sender, __TimyUSB_ProgressEvent e);
}
