// Stand-in part of Microsoft.VisualBasic.Compatibility: VB6's "String * n", a string that always holds
// exactly n characters (Chr(0)s until set; a shorter value is padded with spaces, a longer one cut).
using System;

namespace Microsoft.VisualBasic.Compatibility.VB6
{
    public class FixedLengthString
    {
        readonly int maxChars;
        string value;

        public FixedLengthString(int MaxChars)
        {
            if (MaxChars < 0) throw new ArgumentOutOfRangeException(nameof(MaxChars));
            maxChars = MaxChars;
            value = new string('\0', MaxChars);
        }

        public FixedLengthString(int MaxChars, string InitialValue) : this(MaxChars)
        {
            Value = InitialValue;
        }

        public string Value
        {
            get { return value; }
            set
            {
                string s = value ?? "";
                this.value = s.Length >= maxChars ? s.Substring(0, maxChars) : s.PadRight(maxChars);
            }
        }

        public override string ToString() { return value; }
    }
}
