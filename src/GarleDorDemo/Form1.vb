' Initializes the AxTimyUSB1 control when the form loads, fills ComboBox1 with one entry per
' detected device, opens a connection on the selected entry's index when Button1 is clicked, and
' appends each received USB input to TextBox1.
Imports System.Math

Public Class Form1

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim intDevices As Integer
        AxTimyUSB1.Init()
        intDevices = AxTimyUSB1.NumDevices()
        If intDevices > 0 Then
            LoadDevices(intDevices)
        Else
            MsgBox("No devices found. Please connect a device to the USB port before you use this program.")
        End If
    End Sub

    Public Sub LoadDevices(ByVal intDevices As Integer)
        Dim i As Integer
        ComboBox1.Items.Clear()
        If intDevices > 0 Then
            For i = 1 To intDevices
                ComboBox1.Items.Add("Device " & i)
            Next
            ' Entry labels count from 1 but indices count from 0, so with 3 devices "Device 1" to
            ' "Device 3" map to indices 0 to 2, and preselecting 0 gives Button1 a valid index.
            ComboBox1.SelectedIndex = 0
            ComboBox1.Enabled = True
        End If

    End Sub

    Private Sub AxTimyUSB1_USBInput(ByVal sender As System.Object, ByVal e As AxGARLEDOR.__TimyUSB_USBInputEvent) Handles AxTimyUSB1.USBInput
        ' Add a linebreak at the end, then Append it to the TextBox 1
        TextBox1.AppendText(e.data + vbCrLf)
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        AxTimyUSB1.OpenConnection(ComboBox1.SelectedIndex)
    End Sub

    Private Sub AxTimyUSB1_ConnectionOpen(ByVal sender As Object, ByVal e As System.EventArgs) Handles AxTimyUSB1.ConnectionOpen

        ' Nothing to do here

    End Sub

End Class
