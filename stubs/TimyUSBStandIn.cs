// Stand-in for the native TimyUSB ActiveX control (CLSID 26BDC09C-638C-436B-91C0-FE45AB51D78B)
// and the USB timing devices it drives, neither of which can be had here. It implements
// GARLEDOR._TimyUSB and offers the __TimyUSB events through a connection point, as the control does.
namespace GarleDorStubs
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using GARLEDOR;

    public class TimyUSBStandIn : _TimyUSB, IConnectionPointContainer, IConnectionPoint
    {
        public const string StandInVersion = "1.0 (stand-in)";
        private const int NotInitialized = 1, NoSuchDevice = 2, NotConnected = 3, FileUnreadable = 4;

        private enum FlashState { Undefined, Blank, Preparing, Filling, Updated, Bad }

        private readonly SortedDictionary<int, __TimyUSB> sinks = new SortedDictionary<int, __TimyUSB>();
        private readonly Queue<string> waiting = new Queue<string>();
        private int nextCookie;
        private bool initialized, logOn, progressOn;
        private int openDevice = -1, status, writeErrors;
        private string statusText = "OK";
        private FlashState flashState = FlashState.Undefined;

        /// <summary>The commands the open device took, in order.</summary>
        public readonly List<string> Commands = new List<string>();
        /// <summary>The bytes the last firmware update wrote to the device.</summary>
        public readonly List<byte> Flash = new List<byte>();
        /// <summary>Each event raised to the sinks: its name and arguments, as the sinks left them.</summary>
        public readonly List<string> Raised = new List<string>();

        public TimyUSBStandIn(int numDevices)
        {
            NumDevices = numDevices;
        }

        public string RawChunk { get; private set; }
        public int NumDevices { get; private set; }
        public int OpenDevice { get { return openDevice; } }

        public int BulkWriteBufferSize() { return 64; }

        public string ConnectionStateAsString()
        {
            return openDevice < 0 ? "Not connected" : "Connected to device " + openDevice;
        }

        public bool ConnectionStateDeviceIsConnected() { return openDevice >= 0; }
        public bool ConnectionStateDeviceIsNotConnected() { return openDevice < 0; }

        public short CloseConnection()
        {
            if (openDevice < 0)
                return (short) Outcome("CloseConnection()", NotConnected, "No device is connected");
            openDevice = -1;
            Raise("ConnectionClosed", s => s.ConnectionClosed());
            return (short) Outcome("CloseConnection()", 0, "OK");
        }

        public string FlashStateAsString() { return flashState.ToString(); }
        public bool FlashStateIsBad() { return flashState == FlashState.Bad; }
        public bool FlashStateIsBlank() { return flashState == FlashState.Blank; }
        public bool FlashStateIsFilling() { return flashState == FlashState.Filling; }
        public bool FlashStateIsPreparing() { return flashState == FlashState.Preparing; }
        public bool FlashStateIsUndefined() { return flashState == FlashState.Undefined; }
        public bool FlashStateIsUpdated() { return flashState == FlashState.Updated; }

        public int FlashUpdate(string pn)
        {
            string call = "FlashUpdate(" + pn + ")";
            if (openDevice < 0)
            {
                flashState = FlashState.Bad;
                return Outcome(call, NotConnected, "No device is connected");
            }
            byte[] image;
            try
            {
                image = File.ReadAllBytes(pn);
            }
            catch (Exception e)
            {
                flashState = FlashState.Bad;
                return Outcome(call, FileUnreadable, e.Message);
            }
            flashState = FlashState.Preparing;
            Flash.Clear();
            flashState = FlashState.Filling;
            for (int sent = 0; sent < image.Length;)
            {
                int chunk = Math.Min(BulkWriteBufferSize(), image.Length - sent);
                Flash.AddRange(new ArraySegment<byte>(image, sent, chunk));
                sent += chunk;
                int numBytes = sent, maxNumBytes = image.Length;
                if (progressOn)
                    Raise("Progress", s => s.Progress(ref numBytes, ref maxNumBytes), () => numBytes, () => maxNumBytes);
            }
            flashState = FlashState.Updated;
            Raise("UpdateCompleted", s => s.UpdateCompleted());
            return Outcome(call, 0, "OK");
        }

        public string DriverInfoAPIVersionAsString() { return StandInVersion; }
        public string DriverInfoDriverBuildNumberAsString() { return "1 (stand-in)"; }
        public string DriverInfoDriverVersionAsString() { return StandInVersion; }
        public string DriverInfoFlagsAsString() { return "none (stand-in)"; }

        public void Init()
        {
            initialized = true;
            Outcome("Init()", 0, "OK");
        }

        public bool LogIsOn() { return logOn; }
        public void LogSwitchOff() { logOn = false; }
        public void LogSwitchOn() { logOn = true; }
        public int NumWriteErrors() { return writeErrors; }

        public short OpenConnection(int deviceNbr)
        {
            string call = "OpenConnection(" + deviceNbr + ")";
            if (!initialized)
                return (short) Outcome(call, NotInitialized, "Init was not called", true);
            if (deviceNbr < 0 || deviceNbr >= NumDevices)
                return (short) Outcome(call, NoSuchDevice, "No device " + deviceNbr);
            openDevice = deviceNbr;
            Raise("ConnectionOpen", s => s.ConnectionOpen());
            Outcome(call, 0, "OK");
            while (openDevice >= 0 && waiting.Count > 0)
                Deliver(waiting.Dequeue());
            return 0;
        }

        public bool ProgressEventIsOn() { return progressOn; }
        public void ProgressEventSwitchOff() { progressOn = false; }
        public void ProgressEventSwitchOn() { progressOn = true; }

        public int SendCommand(string command)
        {
            string call = "SendCommand(" + command + ")";
            if (openDevice < 0)
            {
                writeErrors++;
                return Outcome(call, NotConnected, "No device is connected");
            }
            Commands.Add(command);
            Raise("SendComplete", s => s.SendComplete());
            return Outcome(call, 0, "OK");
        }

        public int USBStatusLast() { return status; }
        public string USBStatusLastAsString() { return statusText; }
        public CVersion Version() { return new VersionStandIn(); }

        /// <summary>Device side: the open device sends a line; it waits while none is open.</summary>
        public void Receive(string line)
        {
            if (openDevice < 0)
                waiting.Enqueue(line);
            else
                Deliver(line);
        }

        /// <summary>Device side: one more device is plugged in.</summary>
        public void PlugIn()
        {
            NumDevices++;
            Raise("PnPConnect", s => s.PnPConnect());
        }

        /// <summary>Device side: the last device is unplugged, closing its connection first.</summary>
        public void Unplug()
        {
            if (NumDevices == 0)
                return;
            if (openDevice == NumDevices - 1)
                CloseConnection();
            NumDevices--;
            Raise("PnPRemove", s => s.PnPRemove());
        }

        private void Deliver(string line)
        {
            RawChunk = line;
            Raise("USBInputRaw", s => s.USBInputRaw());
            string data = line;
            Raise("USBInput", s => s.USBInput(ref data), () => data);
        }

        /// <summary>Records a call's outcome as the last status, raises Error (or ErrorInternal)
        /// on failure and Message while the log is on; returns the code.</summary>
        private int Outcome(string call, int code, string text, bool internalError = false)
        {
            int eventCode = code;
            string eventText = text;
            if (internalError)
                Raise("ErrorInternal", s => s.ErrorInternal(ref eventCode, ref eventText), () => eventCode, () => eventText);
            else if (code != 0)
                Raise("Error", s => s.Error(ref eventCode, ref eventText), () => eventCode, () => eventText);
            status = eventCode;
            statusText = eventText;
            if (logOn)
            {
                string line = call + ": " + eventText;
                Raise("Message", s => s.Message(ref line), () => line);
            }
            return code;
        }

        private void Raise(string name, Action<__TimyUSB> call, params Func<object>[] arguments)
        {
            foreach (__TimyUSB sink in sinks.Values.ToList())
                call(sink);
            Raised.Add(string.Join(" ", new[] { name }.Concat(arguments.Select(a => a().ToString()))));
        }

        public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
        {
            if (riid != typeof(__TimyUSB).GUID)
                throw new COMException("No connection point for " + riid, unchecked((int) 0x80040200));
            ppCP = this;
        }

        public void Advise(object pUnkSink, out int pdwCookie)
        {
            pdwCookie = ++nextCookie;
            sinks.Add(pdwCookie, (__TimyUSB) pUnkSink);
        }

        public void Unadvise(int dwCookie)
        {
            sinks.Remove(dwCookie);
        }

        public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum) { throw new NotImplementedException(); }
        /// <summary>
        /// In this stub, GetConnectionInterface and GetConnectionPointContainer throw
        /// NotImplementedException. A standard COM connection point instead returns the IID of the
        /// outgoing interface it serves, which here would be __TimyUSB, and the container that
        /// handed it out, which here would be this same object. Callers that ask a connection point
        /// for either of these therefore fail against this stub.
        /// </summary>
        public void GetConnectionInterface(out Guid pIID) { throw new NotImplementedException(); }
        public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC) { throw new NotImplementedException(); }
        public void EnumConnections(out IEnumConnections ppEnum) { throw new NotImplementedException(); }

        private class VersionStandIn : CVersion
        {
            public string AsString() { return StandInVersion; }
        }
    }
}
