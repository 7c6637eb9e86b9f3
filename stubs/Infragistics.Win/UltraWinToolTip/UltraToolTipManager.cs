// Plain stand-in for part of the Infragistics.Win library, which can't be had:
// UltraToolTipManager, which shows tool tips for controls through the Windows Forms ToolTip:
// on hover while a tip is enabled, and on demand through ShowToolTip. Written from the callers' use.

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinToolTip
{
    // The tip of one control: its text, its title, and whether it shows when the mouse rests on the control.
    public class UltraToolTipInfo
    {
        public UltraToolTipInfo(string toolTipText, ToolTipImage toolTipImage, string toolTipTitle, DefaultableBoolean enabled)
        {
            ToolTipText = toolTipText;
            ToolTipImage = toolTipImage;
            ToolTipTitle = toolTipTitle;
            Enabled = enabled;
        }

        public string ToolTipText { get; set; }

        public ToolTipImage ToolTipImage { get; set; }

        public string ToolTipTitle { get; set; }

        // False only stops the tip showing on hover; ShowToolTip still shows it.
        public DefaultableBoolean Enabled { get; set; }
    }

    public class UltraToolTipManager : Component
    {
        private readonly ToolTip toolTip = new ToolTip();
        private readonly Dictionary<Control, UltraToolTipInfo> tips = new Dictionary<Control, UltraToolTipInfo>();
        private Control shownOn;

        public UltraToolTipManager(IContainer container)
        {
            if (container != null)
                container.Add(this);
        }

        public ContainerControl ContainingControl { get; set; }

        public ToolTipDisplayStyle DisplayStyle { get; set; }

        // The title of tips whose info has none.
        public string ToolTipTitle { get; set; }

        public void SetUltraToolTip(Control control, UltraToolTipInfo info)
        {
            if (!tips.ContainsKey(control))
            {
                control.MouseHover += OnControlMouseHover;
                control.MouseLeave += OnControlMouseLeave;
            }
            tips[control] = info;
        }

        // Shows the control's tip now, whether or not it is enabled for hovering.
        public void ShowToolTip(Control control)
        {
            UltraToolTipInfo info;
            if (!tips.TryGetValue(control, out info))
                return;
            string title = string.IsNullOrEmpty(info.ToolTipTitle) ? ToolTipTitle : info.ToolTipTitle;
            string text = info.ToolTipText;
            if (string.IsNullOrEmpty(text))
            {
                text = title;
                title = null;
            }
            if (string.IsNullOrEmpty(text))
                return;
            HideToolTip();
            toolTip.IsBalloon = DisplayStyle == ToolTipDisplayStyle.BalloonTip;
            toolTip.ToolTipTitle = title ?? string.Empty;
            toolTip.Show(text, control, new Point(control.Width / 2, control.Height / 2));
            shownOn = control;
        }

        public void HideToolTip()
        {
            if (shownOn == null)
                return;
            toolTip.Hide(shownOn);
            shownOn = null;
        }

        private void OnControlMouseHover(object sender, EventArgs e)
        {
            Control control = (Control)sender;
            if (tips[control].Enabled != DefaultableBoolean.False)
                ShowToolTip(control);
        }

        private void OnControlMouseLeave(object sender, EventArgs e)
        {
            if (sender == shownOn && tips[shownOn].Enabled != DefaultableBoolean.False)
                HideToolTip();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
                toolTip.Dispose();
            base.Dispose(disposing);
        }
    }
}
