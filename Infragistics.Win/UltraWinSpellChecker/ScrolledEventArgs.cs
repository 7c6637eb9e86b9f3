namespace Infragistics.Win.UltraWinSpellChecker
{
    using System;
    using System.Diagnostics;
    using System.Windows.Forms;

    /// <summary>
    /// The arguments for the <see cref="IUltraSpellChecker.Scrolled"/> event.
    /// </summary>
    [DebuggerDisplay("ScrollOrientation: {scrollOrientation}, IsScrollEnd: {isScrollEnd}")]
    public class ScrolledEventArgs : System.EventArgs
    {
        /// <summary>
        /// Hidden from the debugger's field view because DebuggerDisplay already shows this value.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private bool isScrollEnd;

        /// <summary>
        /// Hidden for the same reason; DebuggerDisplay names these private fields, so renaming them
        /// breaks that display string.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Orientation scrollOrientation;

        /// <summary>
        /// Initializes an instance of <see cref="ScrolledEventArgs"/> with data passed to the event.
        /// </summary>
        /// <param name="scrollOrientation">
        /// The orientation of the scroll that generated the scroll event (either <see cref="Orientation.Horizontal"/> or <see cref="Orientation.Vertical"/>).
        /// </param>
        /// <param name="isScrollEnd">Indicates if the user hit the end of the scroll bar range (specified in the <see cref="ScrollBar.Minimum"/> and <see cref="ScrollBar.Maximum"/> properties).</param>
        public ScrolledEventArgs(Orientation scrollOrientation, bool isScrollEnd)
        {
            // Both values are fixed at construction; the class exposes only getters, so handlers
            // cannot change what the scroll reported.
            this.scrollOrientation = scrollOrientation;
            // True only when the scroll reached Minimum or Maximum of the scroll bar range,
            // letting handlers tell an end hit from an ordinary scroll step.
            this.isScrollEnd = isScrollEnd;
        }

        /// <summary>
        /// Indicates if the user hit the end of the scroll bar range (specified in the <see cref="ScrollBar.Minimum"/> and <see cref="ScrollBar.Maximum"/> properties).
        /// </summary>
        public bool IsScrollEnd
        {
            get { return this.isScrollEnd; }
        }

        /// <summary>
        /// The orientation of the scroll that generated the scroll event (either <see cref="Orientation.Horizontal"/> or <see cref="Orientation.Vertical"/>).
        /// </summary>
        public Orientation ScrollOrientation
        {
            get { return this.scrollOrientation; }
        }
    }
}
