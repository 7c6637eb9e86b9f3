// Plain stand-in for part of the Infragistics.Win library, which can't be had: the spell checker
// interface that the spell checker converter lists components of. Written from the callers' use.

namespace Infragistics.Win.UltraWinSpellChecker
{
    public interface IUltraSpellChecker
    {
    }
}
