// Plain stand-in for part of the Infragistics.Win library, which can't be had:
// the groups and items of UltraExplorerBar, their settings, collections, event arguments and enumerations.
// Written from the callers' use.

using System;
using System.Collections;
using System.Collections.Generic;

namespace Infragistics.Win.UltraWinExplorerBar
{
    public delegate void GroupEventHandler(object sender, GroupEventArgs e);

    public delegate void ItemEventHandler(object sender, ItemEventArgs e);

    public class GroupEventArgs : EventArgs
    {
        private readonly UltraExplorerBarGroup group;

        public GroupEventArgs(UltraExplorerBarGroup group)
        {
            this.group = group;
        }

        public UltraExplorerBarGroup Group
        {
            get { return group; }
        }
    }

    public class ItemEventArgs : EventArgs
    {
        private readonly UltraExplorerBarItem item;

        public ItemEventArgs(UltraExplorerBarItem item)
        {
            this.item = item;
        }

        public UltraExplorerBarItem Item
        {
            get { return item; }
        }
    }

    public enum AnimationSpeed
    {
        Default,
        Medium
    }

    public enum GroupStyle
    {
        Default,
        LargeImages,
        ControlContainer
    }

    public enum ItemStyle
    {
        Default,
        StateButton
    }

    // Default shows the groups one under another with their items; OutlookNavigationPane shows one group at a time.
    public enum UltraExplorerBarStyle
    {
        Default,
        OutlookNavigationPane
    }

    public enum UltraExplorerBarViewStyle
    {
        Default,
        VisualStudio2005
    }

    public class GroupSettings
    {
        private UIElementBorderStyle borderStyleItemArea = UIElementBorderStyle.Default;
        private int containerHeight = -1;
        private GroupStyle style = GroupStyle.Default;

        internal event EventHandler Changed;

        public UIElementBorderStyle BorderStyleItemArea
        {
            get { return borderStyleItemArea; }
            set { borderStyleItemArea = value; OnChanged(); }
        }

        // Height of the group's item area or container, in pixels; -1 leaves it to the bar.
        public int ContainerHeight
        {
            get { return containerHeight; }
            set { containerHeight = value; OnChanged(); }
        }

        public GroupStyle Style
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

    public class ItemSettings
    {
        private DefaultableBoolean enabled = DefaultableBoolean.Default;

        internal event EventHandler Changed;

        // False makes the items unclickable.
        public DefaultableBoolean Enabled
        {
            get { return enabled; }
            set
            {
                enabled = value;
                EventHandler handler = Changed;
                if (handler != null)
                    handler(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Unlike Enabled, these three settings raise no Changed event, so setting them refreshes
        /// nothing in this stub. In Infragistics they change how the items are laid out and drawn.
        /// </summary>
        public DefaultableBoolean ReserveImageSpace { get; set; }

        public DefaultableBoolean UseDefaultImage { get; set; }

        public ItemStyle Style { get; set; }
    }

    public class UltraExplorerBarGroup
    {
        private readonly ItemsCollection items;
        private readonly GroupSettings settings = new GroupSettings();
        private readonly ItemSettings itemSettings = new ItemSettings();
        private UltraExplorerBarContainerControl container;
        private string text = string.Empty;
        private bool enabled = true;
        private bool expanded = true;
        private bool visible = true;

        public UltraExplorerBarGroup()
        {
            items = new ItemsCollection(this);
            settings.Changed += delegate { OnChanged(); };
            itemSettings.Changed += delegate { OnChanged(); };
        }

        internal UltraExplorerBar Bar { get; set; }

        internal GroupsCollection Collection { get; set; }

        public int Index
        {
            get { return Collection == null ? -1 : Collection.IndexOf(this); }
        }

        // The control shown as the group's content.
        public UltraExplorerBarContainerControl Container
        {
            get { return container; }
            set { container = value; OnChanged(); }
        }

        public bool Enabled
        {
            get { return enabled; }
            set { enabled = value; OnChanged(); }
        }

        // Whether the group shows its content, where groups are shown one under another.
        public bool Expanded
        {
            get { return expanded; }
            set { expanded = value; OnChanged(); }
        }

        public ItemsCollection Items
        {
            get { return items; }
        }

        public ItemSettings ItemSettings
        {
            get { return itemSettings; }
        }

        public GroupSettings Settings
        {
            get { return settings; }
        }

        public string Text
        {
            get { return text; }
            set { text = value ?? string.Empty; OnChanged(); }
        }

        public bool Visible
        {
            get { return visible; }
            set { visible = value; OnChanged(); }
        }

        internal void OnChanged()
        {
            if (Bar != null)
                Bar.RefreshGroups();
        }
    }

    public class UltraExplorerBarItem
    {
        private readonly ItemSettings settings = new ItemSettings();
        private string text = string.Empty;

        public UltraExplorerBarItem()
        {
            settings.Changed += delegate { OnChanged(); };
        }

        internal UltraExplorerBarGroup Group { get; set; }

        public int Index
        {
            get { return Group == null ? -1 : Group.Items.IndexOf(this); }
        }

        public ItemSettings Settings
        {
            get { return settings; }
        }

        public string Text
        {
            get { return text; }
            set { text = value ?? string.Empty; OnChanged(); }
        }

        private void OnChanged()
        {
            if (Group != null)
                Group.OnChanged();
        }
    }

    public class GroupsCollection : IEnumerable<UltraExplorerBarGroup>
    {
        private readonly List<UltraExplorerBarGroup> groups = new List<UltraExplorerBarGroup>();
        private readonly UltraExplorerBar bar;

        internal GroupsCollection(UltraExplorerBar bar)
        {
            this.bar = bar;
        }

        public void AddRange(UltraExplorerBarGroup[] groupsToAdd)
        {
            foreach (UltraExplorerBarGroup group in groupsToAdd)
            {
                group.Bar = bar;
                group.Collection = this;
                groups.Add(group);
            }
            bar.RefreshGroups();
        }

        public int IndexOf(UltraExplorerBarGroup group)
        {
            return groups.IndexOf(group);
        }

        public IEnumerator<UltraExplorerBarGroup> GetEnumerator()
        {
            return groups.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return groups.GetEnumerator();
        }
    }

    public class ItemsCollection : IEnumerable<UltraExplorerBarItem>
    {
        private readonly List<UltraExplorerBarItem> items = new List<UltraExplorerBarItem>();
        private readonly UltraExplorerBarGroup group;

        internal ItemsCollection(UltraExplorerBarGroup group)
        {
            this.group = group;
        }

        public void AddRange(UltraExplorerBarItem[] itemsToAdd)
        {
            foreach (UltraExplorerBarItem item in itemsToAdd)
            {
                item.Group = group;
                items.Add(item);
            }
            group.OnChanged();
        }

        public int IndexOf(UltraExplorerBarItem item)
        {
            return items.IndexOf(item);
        }

        public IEnumerator<UltraExplorerBarItem> GetEnumerator()
        {
            return items.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return items.GetEnumerator();
        }
    }
}
