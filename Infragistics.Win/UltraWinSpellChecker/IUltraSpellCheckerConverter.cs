using System.ComponentModel;

namespace Infragistics.Win.UltraWinSpellChecker
{
    #region Converters

    #region IUltraSpellCheckerConverter

    /// <summary>
    /// Converts an instance of IUltraSpellChecker for the design-time property
    /// grid.
    /// </summary>
    public class IUltraSpellCheckerConverter : ReferenceConverter
    {
        /// <summary>
        /// Creates a new instance of this class.
        /// </summary>
        public IUltraSpellCheckerConverter()
            : base(typeof(IUltraSpellChecker))
        {
        }
    }

    #endregion //IUltraSpellCheckerConverter
    #endregion //Converters
}
