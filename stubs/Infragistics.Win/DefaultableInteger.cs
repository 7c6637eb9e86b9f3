// Plain stand-in for part of the Infragistics.Win library, which can't be had: an integer that may be
// left at its default (not set).

namespace Infragistics.Win
{
    public struct DefaultableInteger
    {
        private readonly int value;
        private readonly bool isSet;

        public DefaultableInteger(int value)
        {
            this.value = value;
            isSet = true;
        }

        public static DefaultableInteger Default
        {
            get { return new DefaultableInteger(); }
        }

        public int Value
        {
            get { return value; }
        }

        public override string ToString()
        {
            return isSet ? value.ToString() : "Default";
        }
    }
}
