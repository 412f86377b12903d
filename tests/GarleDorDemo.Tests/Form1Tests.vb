''' <summary>The demo's jobs, through the real Form1 joined to the stand-in control as the demo host joins it.</summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' The 2 sets how many devices the form lists, as the first test checks.
    ''' </summary>
    Private ReadOnly device As New TimyUSBStandIn(2)
    Private ReadOnly form As New Form1()

    Public Sub New()
        ' Joining comes before Show because Show raises Load, which fills the device list.
        DemoHost.Join(form, device)
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    Private ReadOnly Property Devices As ComboBox
        Get
            Return CType(form.Controls("ComboBox1"), ComboBox)
        End Get
    End Property

    <Fact>
    Public Sub LoadListsOneEntryADeviceWithTheFirstSelected()
        Assert.Equal(New Object() {"Device 1", "Device 2"}, Devices.Items.Cast(Of Object)().ToArray())
        Assert.Equal(0, Devices.SelectedIndex)
    End Sub

    <Fact>
    Public Sub OpenDeviceOpensTheDeviceOfTheChosenIndex()
        Devices.SelectedIndex = 1
        CType(form.Controls("Button1"), Button).PerformClick()
        Assert.Equal(1, device.OpenDevice)
    End Sub

    <Fact>
    Public Sub LinesTheDeviceSendsAppearOneALine()
        device.Receive("first")
        ' Clicking between the two receipts shows that opening a device keeps lines already shown.
        CType(form.Controls("Button1"), Button).PerformClick()
        device.Receive("second")
        ' The trailing empty entry comes from each received line ending in a line break.
        Assert.Equal(New String() {"first", "second", ""}, CType(form.Controls("TextBox1"), TextBox).Lines)
    End Sub
End Class
