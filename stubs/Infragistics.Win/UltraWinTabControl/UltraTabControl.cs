// Plain stand-in for part of the Infragistics.Win library, which can't be had:
// UltraTabControl, built on the Windows Forms TabControl: each UltraTab becomes a tab whose page
// holds the tab's UltraTabPageControl, so clicking a tab shows its page. Written from the callers' use.

using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTabControl
{
    // The controls of one tab.
    public class UltraTabPageControl : Panel
    {
    }

    // Controls meant for every tab. The stand-in keeps this page hidden and does not show its controls on the tabs.
    public class UltraTabSharedControlsPage : Panel
    {
    }

    public class UltraTab
    {
        private string text = string.Empty;
        private TabPage host;

        public UltraTabPageControl TabPage { get; set; }

        public string Text
        {
            get { return text; }
            set
            {
                text = value ?? string.Empty;
                if (host != null)
                    host.Text = text;
            }
        }

        // Moves the tab's page control onto a new page of the tab control.
        internal TabPage CreateHost()
        {
            host = new TabPage(text);
            if (TabPage != null)
            {
                TabPage.Dock = DockStyle.Fill;
                TabPage.Visible = true;
                host.Controls.Add(TabPage);
            }
            return host;
        }
    }

    public class UltraTabsCollection : IEnumerable<UltraTab>
    {
        private readonly List<UltraTab> tabs = new List<UltraTab>();
        private readonly TabControl strip;

        internal UltraTabsCollection(TabControl strip)
        {
            this.strip = strip;
        }

        public void AddRange(UltraTab[] tabsToAdd)
        {
            foreach (UltraTab tab in tabsToAdd)
            {
                tabs.Add(tab);
                strip.TabPages.Add(tab.CreateHost());
            }
        }

        public IEnumerator<UltraTab> GetEnumerator()
        {
            return tabs.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return tabs.GetEnumerator();
        }
    }

    public class UltraTabControl : Control, ISupportInitialize
    {
        private readonly TabControl strip = new TabControl();
        private readonly UltraTabsCollection tabs;
        private UltraTabSharedControlsPage sharedControlsPage;

        public UltraTabControl()
        {
            tabs = new UltraTabsCollection(strip);
            strip.Dock = DockStyle.Fill;
            Controls.Add(strip);
        }

        public UltraTabsCollection Tabs
        {
            get { return tabs; }
        }

        public UltraTabSharedControlsPage SharedControlsPage
        {
            get { return sharedControlsPage; }
            set
            {
                sharedControlsPage = value;
                if (value != null)
                    value.Visible = false;
            }
        }

        void ISupportInitialize.BeginInit()
        {
        }

        void ISupportInitialize.EndInit()
        {
        }
    }
}
