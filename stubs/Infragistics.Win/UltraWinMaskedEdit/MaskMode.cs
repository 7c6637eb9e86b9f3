// Plain stand-in for part of the Infragistics.Win library, which can't be had: how a masked value is
// given (raw, or with the mask's literals). Written from the callers' use.

namespace Infragistics.Win.UltraWinMaskedEdit
{
    public enum MaskMode
    {
        Raw,
        IncludeLiterals,
        IncludePromptChars,
        IncludeBoth
    }
}
