// Plain stand-in for part of the Infragistics.Win library, which can't be had:
// UltraStatusBar, a status bar built on the Windows Forms StatusStrip, whose panels show text
// or a progress bar. Written from the callers' use.

using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinStatusBar
{
    public enum PanelStyle
    {
        Default,
        Text,
        Progress
    }

    public enum ResizeStyle
    {
        Default,
        Immediate
    }

    public enum ViewStyle
    {
        Default,
        Office2003
    }

    public class UltraStatusBar : StatusStrip
    {
        private readonly StatusPanelsCollection panels;

        public UltraStatusBar()
        {
            panels = new StatusPanelsCollection(this);
            SizingGrip = false;
        }

        public StatusPanelsCollection Panels
        {
            get { return panels; }
        }

        /// <summary>
        /// ResizeStyle and ViewStyle are only stored in this stub and change neither resizing nor
        /// drawing. In Infragistics, ViewStyle sets the look of the bar.
        /// </summary>
        public ResizeStyle ResizeStyle { get; set; }

        public ViewStyle ViewStyle { get; set; }
    }

    public class StatusPanelsCollection : IEnumerable<UltraStatusPanel>
    {
        private readonly List<UltraStatusPanel> panels = new List<UltraStatusPanel>();
        private readonly UltraStatusBar bar;

        internal StatusPanelsCollection(UltraStatusBar bar)
        {
            this.bar = bar;
        }

        public UltraStatusPanel this[int index]
        {
            get { return panels[index]; }
        }

        // Adds the panels and shows each as an item of the status strip.
        public void AddRange(UltraStatusPanel[] panelsToAdd)
        {
            foreach (UltraStatusPanel panel in panelsToAdd)
            {
                panels.Add(panel);
                bar.Items.Add(panel.CreateItem());
            }
        }

        public IEnumerator<UltraStatusPanel> GetEnumerator()
        {
            return panels.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return panels.GetEnumerator();
        }
    }

    // A panel of the status bar: a text panel, or with Style = Progress a progress bar.
    public class UltraStatusPanel
    {
        private readonly ProgressBarInfo progressBarInfo = new ProgressBarInfo();
        private PanelStyle style = PanelStyle.Default;
        private string text = string.Empty;
        private int width = 100;
        private bool visible = true;
        private ToolStripStatusLabel label;
        private ToolStripProgressBar progressBar;

        public UltraStatusPanel()
        {
            progressBarInfo.Changed += delegate { UpdateItem(); };
        }

        public PanelStyle Style
        {
            get { return style; }
            set { style = value; UpdateItem(); }
        }

        public string Text
        {
            get { return text; }
            set { text = value ?? string.Empty; UpdateItem(); }
        }

        public int Width
        {
            get { return width; }
            set { width = value; UpdateItem(); }
        }

        public bool Visible
        {
            get { return visible; }
            set { visible = value; UpdateItem(); }
        }

        public ProgressBarInfo ProgressBarInfo
        {
            get { return progressBarInfo; }
        }

        /// <summary>
        /// The kind of item is chosen once, from Style at the moment AddRange calls this. Setting
        /// Style later only updates the same label or bar, so a text panel never becomes a progress
        /// bar here, as it would in Infragistics.
        /// </summary>
        internal ToolStripItem CreateItem()
        {
            if (style == PanelStyle.Progress)
            {
                progressBar = new ToolStripProgressBar();
                progressBar.AutoSize = false;
            }
            else
            {
                label = new ToolStripStatusLabel();
                label.AutoSize = false;
                label.TextAlign = ContentAlignment.MiddleLeft;
                label.BorderSides = ToolStripStatusLabelBorderSides.All;
                label.BorderStyle = Border3DStyle.SunkenOuter;
            }
            UpdateItem();
            return progressBar != null ? (ToolStripItem)progressBar : label;
        }

        private void UpdateItem()
        {
            if (label != null)
            {
                label.Text = text;
                label.Width = width;
                label.Visible = visible;
            }
            if (progressBar != null)
            {
                progressBar.Style = progressBarInfo.Style == UltraWinProgressBar.ProgressBarStyle.Continuous
                    ? System.Windows.Forms.ProgressBarStyle.Continuous : System.Windows.Forms.ProgressBarStyle.Blocks;
                progressBar.Minimum = 0;
                progressBar.Maximum = Math.Max(progressBarInfo.Maximum, 1);
                progressBar.Value = Math.Min(progressBarInfo.Value, progressBar.Maximum);
                progressBar.Width = width;
                progressBar.Visible = visible;
            }
        }
    }

    // The range and position of a progress panel's bar.
    public class ProgressBarInfo
    {
        private int maximum = 100;
        private int value;
        private UltraWinProgressBar.ProgressBarStyle style = UltraWinProgressBar.ProgressBarStyle.Default;

        internal event EventHandler Changed;

        // Lowering the maximum below the value brings the value down with it.
        public int Maximum
        {
            get { return maximum; }
            set
            {
                maximum = Math.Max(0, value);
                this.value = Math.Min(this.value, maximum);
                OnChanged();
            }
        }

        // Kept within 0 and Maximum.
        public int Value
        {
            get { return value; }
            set
            {
                this.value = Math.Max(0, Math.Min(value, maximum));
                OnChanged();
            }
        }

        public UltraWinProgressBar.ProgressBarStyle Style
        {
            get { return style; }
            set { style = value; OnChanged(); }
        }

        private void OnChanged()
        {
            EventHandler handler = Changed;
            if (handler != null)
                handler(this, EventArgs.Empty);
        }
    }
}
