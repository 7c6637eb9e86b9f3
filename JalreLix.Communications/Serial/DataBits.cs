namespace JalreLix.Communications.Serial
{
    /// <summary>Bits per character; the values are the counts that SerialPort.DataBits takes.</summary>
    public enum DataBits
    {
        Five = 5,
        Six = 6,
        Seven = 7,
        Eight = 8,
    }

    /// <summary>The form the data is sent in.</summary>
    public enum DataMode
    {
        Text,
        Hex,
    }
}
