// Plain stand-in for part of the Infragistics.Win library, which can't be had: the mnemonics of a text
// ('&' before a character marks it; "&&" is a plain '&').

using System.Text;

namespace Infragistics.Win
{
    public static partial class Utilities
    {
        // The first character marked as mnemonic, or '\0' when there is none.
        public static char GetFirstMnemonicChar(string text)
        {
            if (text == null)
                return '\0';
            for (int i = 0; i < text.Length - 1; i++)
            {
                if (text[i] != '&')
                    continue;
                if (text[i + 1] != '&')
                    return text[i + 1];
                i++;
            }
            return '\0';
        }

        // The text without its mnemonic marks.
        public static string StripMnemonics(string text)
        {
            if (text == null)
                return null;
            StringBuilder result = new StringBuilder(text.Length);
            for (int i = 0; i < text.Length; i++)
            {
                if (text[i] == '&' && i + 1 < text.Length)
                    i++;
                else if (text[i] == '&')
                    continue;
                result.Append(text[i]);
            }
            return result.ToString();
        }
    }
}
