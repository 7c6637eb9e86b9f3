// Plain stand-in for part of the Infragistics.Win library, which can't be had: more of the embeddable
// editor (see Embeddable.cs), as the toolbar tools that host editors ask it: the value being edited,
// the selection, the edit-mode and drop-down events, and the conversion of a value between the editor,
// the data and the text shown, by the owner's data type and format. Written from the callers' use.

using System;
using System.ComponentModel;
using System.Globalization;
using System.Windows.Forms;

namespace Infragistics.Win
{
    public abstract partial class EmbeddableEditorBase
    {
        private object value;

        public event EventHandler AfterEnterEditMode;
        public event EventHandler AfterExitEditMode;
        public event CancelEventHandler BeforeEnterEditMode;
        public event BeforeExitEditModeEventHandler BeforeExitEditMode;
        public event KeyEventHandler KeyDown;
        public event KeyPressEventHandler KeyPress;
        public event KeyEventHandler KeyUp;
        public event CancelEventHandler BeforeDropDown;
        public event EventHandler AfterDropDown;
        public event EventHandler AfterCloseUp;
        public event EventHandler SelectionChanged;

        // The value being edited; setting another one raises ValueChanged.
        public virtual object Value
        {
            get { return value; }
            set
            {
                if (Equals(this.value, value))
                    return;
                this.value = value;
                RaiseValueChangedEvent();
            }
        }

        // The text being edited.
        public virtual string CurrentEditText
        {
            get { return Convert.ToString(value, CultureInfo.CurrentCulture) ?? string.Empty; }
        }

        // True when the value being edited is one the editor can give back.
        public virtual bool IsValid
        {
            get { return true; }
        }

        public virtual bool IsEnteringEditMode
        {
            get { return false; }
        }

        public virtual bool SupportsDropDown
        {
            get { return false; }
        }

        public virtual string SelectedText
        {
            get
            {
                string text = Convert.ToString(value, CultureInfo.CurrentCulture);
                int start = Math.Min(SelectionStart, text.Length);
                return text.Substring(start, Math.Min(SelectionLength, text.Length - start));
            }
            set
            {
                string text = Convert.ToString(this.value, CultureInfo.CurrentCulture);
                int start = Math.Min(SelectionStart, text.Length);
                int length = Math.Min(SelectionLength, text.Length - start);
                Value = text.Substring(0, start) + (value ?? string.Empty) + text.Substring(start + length);
                SelectionLength = (value ?? string.Empty).Length;
            }
        }

        public virtual int SelectionStart { get; set; }

        public virtual int SelectionLength { get; set; }

        // The value converted the given way for the owner's context; success is false when it can't be.
        public virtual object GetDataFilteredDestinationValue(object sourceValue, ConversionDirection direction, out bool success,
            EmbeddableEditorOwnerBase owner, object ownerContext)
        {
            success = true;
            switch (direction)
            {
                case ConversionDirection.DataValueToDisplayText:
                    return ToDisplayText(sourceValue, owner, ownerContext);
                case ConversionDirection.DisplayTextToDataValue:
                    Type type = owner != null ? owner.GetDataType(ownerContext) : typeof(string);
                    if (sourceValue == null || type == typeof(object) || type.IsInstanceOfType(sourceValue))
                        return sourceValue;
                    try
                    {
                        return Convert.ChangeType(sourceValue, type, CultureInfo.CurrentCulture);
                    }
                    catch (Exception ex) when (ex is FormatException || ex is InvalidCastException || ex is OverflowException)
                    {
                        success = false;
                        return null;
                    }
                default:
                    return sourceValue;
            }
        }

        // The text a value is shown as: formatted by the owner's format when it has one.
        protected virtual string ToDisplayText(object dataValue, EmbeddableEditorOwnerBase owner, object ownerContext)
        {
            if (dataValue == null || dataValue == DBNull.Value)
                return null;
            string format = null;
            IFormatProvider provider = null;
            if (owner != null)
                owner.GetFormatInfo(ownerContext, out format, out provider);
            IFormattable formattable = dataValue as IFormattable;
            if (formattable != null && !string.IsNullOrEmpty(format))
                return formattable.ToString(format, provider ?? CultureInfo.CurrentCulture);
            return Convert.ToString(dataValue, provider ?? CultureInfo.CurrentCulture);
        }

        // The accessible object of the editor shown for the owner's context, a child of parent.
        public virtual AccessibleObject CreateAccessibilityInstance(AccessibleObject parent, EmbeddableEditorOwnerBase owner, object ownerContext)
        {
            return new EditorAccessibleObject(this, parent, owner, ownerContext);
        }

        private class EditorAccessibleObject : AccessibleObject
        {
            private readonly EmbeddableEditorBase editor;
            private readonly AccessibleObject parent;
            private readonly EmbeddableEditorOwnerBase owner;
            private readonly object ownerContext;

            internal EditorAccessibleObject(EmbeddableEditorBase editor, AccessibleObject parent, EmbeddableEditorOwnerBase owner, object ownerContext)
            {
                this.editor = editor;
                this.parent = parent;
                this.owner = owner;
                this.ownerContext = ownerContext;
            }

            public override AccessibleObject Parent
            {
                get { return parent; }
            }

            public override AccessibleRole Role
            {
                get { return AccessibleRole.Text; }
            }

            public override string Value
            {
                get
                {
                    bool success;
                    object value = owner != null ? owner.GetValue(ownerContext) : editor.Value;
                    return editor.GetDataFilteredDestinationValue(value, ConversionDirection.DataValueToDisplayText, out success, owner, ownerContext) as string;
                }
            }
        }
    }
}
