// Plain stand-in for part of the Infragistics.Win library, which can't be had:
// UltraComboEditor, a drop-down list of value-list items built on the Windows Forms ComboBox.
// Written from the callers' use.

using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinEditors
{
    public class UltraComboEditor : ComboBox, ISupportInitialize
    {
        private readonly ValueListItemsCollection items = new ValueListItemsCollection();
        private DropDownStyle dropDownStyle = DropDownStyle.Default;
        private int dropDownListWidth = -1;
        private string nullText = string.Empty;
        private bool showingNullText;

        // Raised whenever the value changes: a selection made by the user or by code, or text typed by the user.
        public event EventHandler ValueChanged;

        public UltraComboEditor()
        {
            items.Changed += OnItemsChanged;
        }

        public new ValueListItemsCollection Items
        {
            get { return items; }
        }

        public new ValueListItem SelectedItem
        {
            get { return base.SelectedItem as ValueListItem; }
        }

        // The selected item's DataValue; the typed text when nothing is selected; Nothing when empty.
        public object Value
        {
            get
            {
                ValueListItem item = SelectedItem;
                if (item != null)
                    return item.DataValue;
                return showingNullText || Text.Length == 0 ? null : Text;
            }
            set
            {
                for (int i = 0; i < items.Count; i++)
                {
                    if (Equals(items[i].DataValue, value))
                    {
                        SelectedIndex = i;
                        return;
                    }
                }
                SelectedIndex = -1;
                if (value != null && base.DropDownStyle == ComboBoxStyle.DropDown)
                    Text = value.ToString();
            }
        }

        // DropDownList lets the user only pick an item; otherwise the text can be typed as well.
        public new DropDownStyle DropDownStyle
        {
            get { return dropDownStyle; }
            set
            {
                dropDownStyle = value;
                base.DropDownStyle = value == DropDownStyle.DropDownList ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown;
                ShowNullText();
            }
        }

        // Width of the drop-down list; -1 makes it as wide as the editor.
        public int DropDownListWidth
        {
            get { return dropDownListWidth; }
            set
            {
                dropDownListWidth = value;
                DropDownWidth = value > 0 ? value : Math.Max(1, Width);
            }
        }

        // Shown, greyed, while nothing is selected or typed.
        public string NullText
        {
            get { return nullText; }
            set
            {
                nullText = value ?? string.Empty;
                ShowNullText();
            }
        }

        public bool Nullable { get; set; }

        void ISupportInitialize.BeginInit()
        {
        }

        void ISupportInitialize.EndInit()
        {
        }

        // Items can only be added or all cleared, so the list is brought level by adding the new ones or clearing it and the text.
        private void OnItemsChanged(object sender, EventArgs e)
        {
            if (items.Count < base.Items.Count)
            {
                base.Items.Clear();
                Text = string.Empty;
            }
            for (int i = base.Items.Count; i < items.Count; i++)
                base.Items.Add(items[i]);
            ShowNullText();
        }

        private void ShowNullText()
        {
            if (SelectedIndex != -1 || Focused || base.DropDownStyle != ComboBoxStyle.DropDown)
                return;
            if (Text.Length != 0 && !showingNullText)
                return;
            showingNullText = nullText.Length != 0;
            base.ForeColor = showingNullText ? SystemColors.GrayText : SystemColors.WindowText;
            Text = nullText;
        }

        private void HideNullText()
        {
            if (!showingNullText)
                return;
            showingNullText = false;
            base.ForeColor = SystemColors.WindowText;
            if (SelectedIndex == -1)
                Text = string.Empty;
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            if (SelectedIndex != -1)
                HideNullText();
            else
                ShowNullText();
            base.OnSelectedIndexChanged(e);
            OnValueChanged();
        }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            if (Focused && !showingNullText && SelectedIndex == -1)
                OnValueChanged();
        }

        protected override void OnEnter(EventArgs e)
        {
            HideNullText();
            base.OnEnter(e);
        }

        protected override void OnLeave(EventArgs e)
        {
            base.OnLeave(e);
            ShowNullText();
        }

        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            if (dropDownListWidth <= 0)
                DropDownWidth = Math.Max(1, Width);
        }

        protected virtual void OnValueChanged()
        {
            EventHandler handler = ValueChanged;
            if (handler != null)
                handler(this, EventArgs.Empty);
        }
    }
}
