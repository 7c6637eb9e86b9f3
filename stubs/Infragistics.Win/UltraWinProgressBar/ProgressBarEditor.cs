// Plain stand-in for part of the Infragistics.Win library, which can't be had: the editor that shows a
// value as a progress bar with a label. The label's "[Formatted]" stands for how far the value is
// between the minimum and the maximum, formatted by the owner's format (a percent format, say); the
// limits and format come from the owner of the moment, else from the owner the editor was made with.

using System;
using System.ComponentModel;
using System.Globalization;

namespace Infragistics.Win.UltraWinProgressBar
{
    public class ProgressBarEditor : EmbeddableEditorBase
    {
        private readonly EmbeddableEditorOwnerBase defaultOwner;

        public ProgressBarEditor(EmbeddableEditorOwnerBase defaultOwner)
        {
            this.defaultOwner = defaultOwner;
        }

        public ProgressBarStyle Style { get; set; }

        // The text shown over the bar.
        public string Label { get; set; }

        public override Type GetEmbeddableElementType()
        {
            return typeof(EmbeddableUIElementBase);
        }

        public override bool CanEditType(Type type)
        {
            return type == typeof(int);
        }

        protected override string ToDisplayText(object dataValue, EmbeddableEditorOwnerBase owner, object ownerContext)
        {
            if (dataValue == null || dataValue == DBNull.Value)
                return null;
            int minimum = Convert.ToInt32(Ask(owner, ownerContext, o => o.GetMinValue(ownerContext)) ?? 0, CultureInfo.InvariantCulture);
            int maximum = Convert.ToInt32(Ask(owner, ownerContext, o => o.GetMaxValue(ownerContext)) ?? 100, CultureInfo.InvariantCulture);
            int value = Convert.ToInt32(dataValue, CultureInfo.InvariantCulture);
            double fraction = maximum > minimum ? (double)(Math.Max(minimum, Math.Min(maximum, value)) - minimum) / (maximum - minimum) : 0;

            string format = FormatOf(owner, ownerContext);
            if (string.IsNullOrEmpty(format))
                format = FormatOf(defaultOwner, ownerContext);
            string formatted = string.IsNullOrEmpty(format) ? fraction.ToString(CultureInfo.CurrentCulture) : fraction.ToString(format, CultureInfo.CurrentCulture);
            return Label == null ? formatted : Label.Replace("[Formatted]", formatted);
        }

        private object Ask(EmbeddableEditorOwnerBase owner, object ownerContext, Func<EmbeddableEditorOwnerBase, object> question)
        {
            object answer = owner != null ? question(owner) : null;
            if (answer == null && defaultOwner != null)
                answer = question(defaultOwner);
            return answer;
        }

        private static string FormatOf(EmbeddableEditorOwnerBase owner, object ownerContext)
        {
            string format = null;
            IFormatProvider provider;
            if (owner != null)
                owner.GetFormatInfo(ownerContext, out format, out provider);
            return format;
        }
    }

    // Offers the label texts a progress bar is commonly given in a property grid.
    public class ProgressBarLabelTypeConverter : StringConverter
    {
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            return new StandardValuesCollection(new[] { "[Formatted]" });
        }
    }
}
