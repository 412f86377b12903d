using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using AxGARLEDOR;
using GarleDorStubs;
using Xunit;

/// <summary>The wrapper's jobs, through an AxTimyUSB attached as the container stand-in attaches it.</summary>
public class AxTimyUSBTests
{
    /// <summary>
    /// Two devices means NumDevices is 2 after Init and only indices 0 and 1 open; index 2 fails
    /// until PlugIn adds a third device.
    /// </summary>
    private readonly TimyUSBStandIn device = new TimyUSBStandIn(2);
    private readonly AxTimyUSB control = new AxTimyUSB();
    private readonly List<string> seen = new List<string>();

    public AxTimyUSBTests()
    {
        // Attaching in the constructor gives every test a live control; the last test shows that
        // an unattached control throws instead.
        AxTimyUSBContainer.Attach(control, device);
    }

    private void Seen(object sender, string what)
    {
        // Every handler must receive the wrapper itself as sender, not the object underneath it.
        Assert.Same(control, sender);
        seen.Add(what);
    }

    [Fact]
    public void ConnectOpensTheChosenDeviceAndClosesIt()
    {
        control.ConnectionOpen += (s, e) => Seen(s, "ConnectionOpen");
        control.ConnectionClosed += (s, e) => Seen(s, "ConnectionClosed");
        control.Init();
        Assert.Equal(2, control.NumDevices);
        Assert.Equal(0, control.OpenConnection(1));
        Assert.Equal(1, device.OpenDevice);
        Assert.True(control.ConnectionStateDeviceIsConnected());
        Assert.False(control.ConnectionStateDeviceIsNotConnected());
        Assert.Equal("Connected to device 1", control.ConnectionStateAsString());
        Assert.Equal(0, control.CloseConnection());
        Assert.True(control.ConnectionStateDeviceIsNotConnected());
        Assert.Equal(new[] { "ConnectionOpen", "ConnectionClosed" }, seen);
    }

    [Fact]
    public void FailedCallsRaiseErrorsWhoseRewriteReachesTheControl()
    {
        // The call before Init is reported through ErrorInternal with code 1, and the handler's 40
        // and "rewritten" become the last status.
        control.ErrorInternal += (s, e) => { Seen(s, "ErrorInternal " + e.code + " " + e.text); e.code = 40; e.text = "rewritten"; };
        control.Error += (s, e) => { Seen(s, "Error " + e.code + " " + e.text); e.code = 41; };
        // This fails because Init has not run yet.
        Assert.NotEqual(0, control.OpenConnection(0));
        Assert.Equal(40, control.USBStatusLast());
        Assert.Equal("rewritten", control.USBStatusLastAsString());
        // Init resets the last status to 0 and "OK".
        control.Init();
        Assert.Equal(0, control.USBStatusLast());
        Assert.Equal("OK", control.USBStatusLastAsString());
        // With two devices, index 2 is out of range, so Error fires with code 2 and the handler's
        // 41 becomes the last status.
        Assert.NotEqual(0, control.OpenConnection(2));
        Assert.Equal(41, control.USBStatusLast());
        Assert.NotEqual(0, control.CloseConnection());
        // Only the call before Init went to ErrorInternal; both failures after Init raised Error
        // and nothing else.
        Assert.Equal(new[] { "ErrorInternal 1 Init was not called", "Error 2 No device 2", "Error 3 No device is connected" }, seen);
        Assert.Equal("Not connected", control.ConnectionStateAsString());
    }

    [Fact]
    public void SendCommandReachesTheOpenDevice()
    {
        control.SendComplete += (s, e) => Seen(s, "SendComplete");
        control.Init();
        control.OpenConnection(0);
        Assert.Equal(0, control.SendCommand("START"));
        Assert.Equal(new[] { "START" }, device.Commands);
        Assert.Equal(0, control.NumWriteErrors());
        // The buffer size of 64 is also the chunk size seen in the flash test, where 150 bytes
        // arrive as 64, 128 and 150.
        Assert.Equal(64, control.BulkWriteBufferSize());
        Assert.Equal(new[] { "SendComplete" }, seen);
    }

    [Fact]
    public void SendCommandWithNoDeviceOpenCountsAWriteError()
    {
        control.Error += (s, e) => Seen(s, "Error");
        control.Init();
        Assert.NotEqual(0, control.SendCommand("START"));
        // A failed send adds one to NumWriteErrors, and nothing reaches the device.
        Assert.Equal(1, control.NumWriteErrors());
        Assert.Empty(device.Commands);
        Assert.Equal(new[] { "Error" }, seen);
    }

    [Fact]
    public void InputWaitsForAnOpenDeviceAndTheRewriteGoesBack()
    {
        control.USBInputRaw += (s, e) => Seen(s, "USBInputRaw " + control.RawChunk);
        control.USBInput += (s, e) => { Seen(s, "USBInput " + e.data); e.data = "rewritten"; };
        control.Init();
        // Input received before a connection is open is held and raises nothing until
        // OpenConnection.
        device.Receive("12:00:01.234");
        Assert.Empty(seen);
        control.OpenConnection(0);
        // The raw event fires before the parsed one, and RawChunk can be read inside the raw
        // handler.
        Assert.Equal(new[] { "USBInputRaw 12:00:01.234", "USBInput 12:00:01.234" }, seen);
        Assert.Equal("USBInput rewritten", device.Raised.Last());
    }

    [Fact]
    public void FlashUpdateWritesTheFileInChunksWithProgressWhileSwitchedOn()
    {
        string path = Path.GetTempFileName();
        // Bytes 0 to 149 give a file of 150 bytes, which is more than two 64-byte chunks.
        File.WriteAllBytes(path, Enumerable.Range(0, 150).Select(i => (byte) i).ToArray());
        control.Progress += (s, e) =>
        {
            Seen(s, "Progress " + e.numBytes + "/" + e.maxNumBytes + " " + control.FlashStateIsFilling());
            e.numBytes = -1;
        };
        control.UpdateCompleted += (s, e) => Seen(s, "UpdateCompleted");
        control.Init();
        control.OpenConnection(0);
        Assert.True(control.FlashStateIsUndefined());
        control.ProgressEventSwitchOn();
        Assert.True(control.ProgressEventIsOn());
        Assert.Equal(0, control.FlashUpdate(path));
        Assert.True(control.FlashStateIsUpdated());
        Assert.Equal("Updated", control.FlashStateAsString());
        Assert.False(control.FlashStateIsPreparing() || control.FlashStateIsBlank());
        Assert.Equal(File.ReadAllBytes(path), device.Flash);
        Assert.Contains("Progress -1 150", device.Raised);
        control.ProgressEventSwitchOff();
        Assert.False(control.ProgressEventIsOn());
        // With progress switched off, this second update raises UpdateCompleted but no Progress
        // events.
        Assert.Equal(0, control.FlashUpdate(path));
        File.Delete(path);
        // The 150 bytes go in chunks of 64, so progress reads 64, 128 and 150, with the flash in
        // the filling state each time.
        Assert.Equal(new[] { "Progress 64/150 True", "Progress 128/150 True", "Progress 150/150 True", "UpdateCompleted", "UpdateCompleted" }, seen);
    }

    [Fact]
    public void FlashUpdateOfAnUnreadableFileLeavesTheFlashBad()
    {
        control.Error += (s, e) => Seen(s, "Error");
        control.Init();
        control.OpenConnection(0);
        // A missing file returns nonzero, raises one Error and leaves the flash state Bad.
        Assert.NotEqual(0, control.FlashUpdate(Path.Combine(Path.GetTempPath(), "no-such-firmware.bin")));
        Assert.True(control.FlashStateIsBad());
        Assert.Equal(new[] { "Error" }, seen);
    }

    [Fact]
    public void DriverInfoAndVersionComeFromTheControl()
    {
        Assert.Equal(TimyUSBStandIn.StandInVersion, control.DriverInfoAPIVersionAsString());
        Assert.Equal(TimyUSBStandIn.StandInVersion, control.DriverInfoDriverVersionAsString());
        Assert.Equal("1 (stand-in)", control.DriverInfoDriverBuildNumberAsString());
        Assert.Equal("none (stand-in)", control.DriverInfoFlagsAsString());
        Assert.Equal(TimyUSBStandIn.StandInVersion, control.Version().AsString());
    }

    [Fact]
    public void LogSwitchedOnReportsEachCallAsAMessage()
    {
        control.Message += (s, e) => { Seen(s, e.text); e.text += " (seen)"; };
        control.Init();
        control.LogSwitchOn();
        Assert.True(control.LogIsOn());
        control.OpenConnection(0);
        // With logging off, the CloseConnection that follows raises no Message, so only the open
        // is recorded.
        control.LogSwitchOff();
        Assert.False(control.LogIsOn());
        control.CloseConnection();
        Assert.Equal(new[] { "OpenConnection(0): OK" }, seen);
        Assert.Equal("Message OpenConnection(0): OK (seen)", device.Raised.Last(r => r.StartsWith("Message")));
    }

    [Fact]
    public void PlugAndPlayReachTheHandlers()
    {
        control.PnPConnect += (s, e) => Seen(s, "PnPConnect");
        control.PnPRemove += (s, e) => Seen(s, "PnPRemove");
        control.ConnectionClosed += (s, e) => Seen(s, "ConnectionClosed");
        control.Init();
        // PlugIn adds a third device, so index 2 becomes valid.
        device.PlugIn();
        Assert.Equal(3, control.NumDevices);
        Assert.Equal(0, control.OpenConnection(2));
        // Unplugging drops the count back to 2 and closes the open connection; ConnectionClosed is
        // raised before PnPRemove.
        device.Unplug();
        Assert.Equal(2, control.NumDevices);
        Assert.True(control.ConnectionStateDeviceIsNotConnected());
        Assert.Equal(new[] { "PnPConnect", "ConnectionClosed", "PnPRemove" }, seen);
    }

    [Fact]
    public void CallsOnAControlNeverAttachedThrowNamingTheMember()
    {
        AxTimyUSB detached = new AxTimyUSB();
        // The exception text names the member that was called, for both a method and a property.
        Assert.Contains("Init", Assert.Throws<AxHost.InvalidActiveXStateException>(() => detached.Init()).ToString());
        Assert.Contains("NumDevices", Assert.Throws<AxHost.InvalidActiveXStateException>(() => detached.NumDevices).ToString());
    }
}
