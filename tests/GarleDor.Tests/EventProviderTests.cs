/*
 * Tests the COM event provider on its own, built over a TimyUSBStandIn with one device and with no
 * wrapper in between. They check ref payload rewrites, duplicate adds and removes, which helper a
 * remove takes, Dispose, and a remove before any add.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using GARLEDOR;
using GarleDorStubs;
using Xunit;

/// <summary>Events through __TimyUSB_Event, without the wrapper.</summary>
public class EventProviderTests
{
    private readonly TimyUSBStandIn device = new TimyUSBStandIn(1);
    private readonly List<string> seen = new List<string>();
    private readonly __TimyUSB_Event events;

    public EventProviderTests()
    {
        events = NewEvents();
        // Removing the very last handler releases the connection point as a COM object, which only
        // a real one is: this handler stays.
        events.PnPRemove += () => { };
        device.Init();
    }

    /// <summary>What the runtime does when a caller subscribes through __TimyUSB_Event.</summary>
    private __TimyUSB_Event NewEvents()
    {
        // The ComEventInterfaceAttribute on the interface names the provider type, which is built
        // with the device as its only constructor argument.
        var kind = (ComEventInterfaceAttribute) Attribute.GetCustomAttribute(typeof(__TimyUSB_Event), typeof(ComEventInterfaceAttribute));
        return (__TimyUSB_Event) Activator.CreateInstance(kind.EventProvider, device);
    }

    private void Opened()
    {
        seen.Add("Opened");
    }

    [Fact]
    public void AHandlerGetsThePayloadAndItsRewriteGoesBack()
    {
        // Parameters are passed by ref, so code 7 and "rewritten" become the device's last status;
        // code 2 is reported because device 5 does not exist.
        events.Error += (ref int code, ref string text) => { seen.Add(code + " " + text); code = 7; text = "rewritten"; };
        device.OpenConnection(5);
        Assert.Equal(new[] { "2 No device 5" }, seen);
        Assert.Equal(7, device.USBStatusLast());
        Assert.Equal("rewritten", device.USBStatusLastAsString());
    }

    [Fact]
    public void AHandlerAddedTwiceRunsTwiceAndNeedsTwoRemoves()
    {
        events.ConnectionOpen += Opened;
        events.ConnectionOpen += Opened;
        device.OpenConnection(0);
        // Each remove takes away one of the two subscriptions, so the three opens give 2, then 1,
        // then 0 calls, three in all.
        events.ConnectionOpen -= Opened;
        device.OpenConnection(0);
        events.ConnectionOpen -= Opened;
        device.OpenConnection(0);
        Assert.Equal(new[] { "Opened", "Opened", "Opened" }, seen);
    }

    [Fact]
    public void ARemoveTakesOnlyAHelperHoldingThatHandlerOfThatKind()
    {
        events.ConnectionOpen += () => seen.Add("other");
        events.ConnectionOpen += Opened;
        events.ConnectionClosed += Opened;
        // The remove spares both the other lambda on ConnectionOpen and the same method on
        // ConnectionClosed.
        events.ConnectionOpen -= Opened;
        device.OpenConnection(0);
        device.CloseConnection();
        Assert.Equal(new[] { "other", "Opened" }, seen);
    }

    [Fact]
    public void DisposeUnadvisesEveryHelper()
    {
        events.ConnectionOpen += Opened;
        ((IDisposable) events).Dispose();
        device.OpenConnection(0);
        Assert.Empty(seen);
    }

    [Fact]
    public void ARemoveWithNothingAddedDoesNothing()
    {
        // A second provider over the same device, where nothing has been added yet.
        __TimyUSB_Event fresh = NewEvents();
        __TimyUSB_USBInputEventHandler received = (ref string data) => seen.Add(data);
        // A remove with nothing to remove is ignored and does not block the add that follows.
        fresh.USBInput -= received;
        fresh.USBInput += received;
        device.OpenConnection(0);
        device.Receive("line");
        Assert.Equal(new[] { "line" }, seen);
    }
}
