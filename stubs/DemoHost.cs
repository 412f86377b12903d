// The demo's start under Mono, standing in for GarleDorDemo.exe's own start with the native control
// registered: it runs the real Form1 against the stand-in control. Its first argument is the number
// of attached devices; each line of standard input is a line the device sends.
namespace GarleDorStubs
{
    using System;
    using System.Linq;
    using System.Threading;
    using System.Windows.Forms;
    using AxGARLEDOR;
    using GarleDorDemo;

    public static class DemoHost
    {
        /// <summary>Joins the form to the stand-in control, as the demo's start does.</summary>
        public static void Join(Form1 form, TimyUSBStandIn control)
        {
            // Mono cannot make the ActiveX control's window; the control draws nothing at run time.
            AxTimyUSB wrapper = form.Controls.OfType<AxTimyUSB>().Single();
            form.Controls.Remove(wrapper);
            AxTimyUSBContainer.Attach(wrapper, control);
        }

        [STAThread]
        public static int Main(string[] args)
        {
            int devices;
            if (args.Length == 0 || !int.TryParse(args[0], out devices))
            {
                Console.Error.WriteLine("usage: mono GarleDorDemoHost.exe <number of devices> < device-lines.txt");
                return 2;
            }
            TimyUSBStandIn control = new TimyUSBStandIn(devices);
            Form1 form = new Form1();
            Join(form, control);
            Thread input = new Thread(() =>
            {
                string line;
                while ((line = Console.In.ReadLine()) != null)
                {
                    string received = line;
                    form.BeginInvoke((Action) (() => control.Receive(received)));
                }
            });
            input.IsBackground = true;
            form.Shown += (sender, e) => input.Start();
            Application.Run(form);
            return 0;
        }
    }
}
