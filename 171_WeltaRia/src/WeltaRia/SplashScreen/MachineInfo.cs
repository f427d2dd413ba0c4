// MachineInfo, opened by the splash's "Machine Info" menu item. Shows this machine's details as the autoloader
// library gathers them (ZALDETIA.AutoloaderLib.Shared.clsMachineInfo).
using System;
using System.Windows.Forms;
using ZALDETIA.AutoloaderLib.Shared;

namespace WeltaRia.SplashScreen
{
    public class MachineInfo : Form
    {
        public MachineInfo()
        {
            clsMachineInfo info = new clsMachineInfo(AppDomain.CurrentDomain.BaseDirectory, Environment.SystemDirectory);
            MachineInfoFiller.GetMachineInformation(info);
            Text = "Machine Info";
            Width = 600; Height = 450;
            Controls.Add(new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, Dock = DockStyle.Fill,
                                       Text = System.Xml.Linq.XElement.Parse(info.GetSerialization()).ToString() });
        }
    }
}
