// Stand-in part of Microsoft.VisualBasic.Compatibility: VB6's Format function, which reads VB6 format strings
// ("0.00", "######0", "dd/mm/yyyy", "yyyymmdd", "hh:nn", "yyyyww", named formats…) rather than .NET ones.
// Numbers round half away from zero; "." and "," stand for the current culture's separators, as in VB6.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using Microsoft.VisualBasic.CompilerServices;

namespace Microsoft.VisualBasic.Compatibility.VB6
{
    internal static class Vb6Format
    {
        static readonly string[] NamedFormats = {
            "General Number", "Currency", "Fixed", "Standard", "Percent", "Scientific", "Yes/No", "True/False",
            "On/Off", "General Date", "Long Date", "Medium Date", "Short Date", "Long Time", "Medium Time", "Short Time" };

        public static string Format(object expression, string style, FirstDayOfWeek dayOfWeek, FirstWeekOfYear weekOfYear)
        {
            // Null gives an empty string in this stub even when the style has a fourth section;
            // VB6's Format uses a fourth section for Null values.
            if (expression == null || expression is DBNull) return "";
            style = style ?? "";
            if (expression is string s)
            {
                if (style.Length == 0) return s;
                // Text that is neither a number nor a date is returned unchanged whatever the
                // style, so this stub ignores the @, &, <, > and ! placeholders, unlike VB6's
                // Format, which fills them from the string.
                if (Information.IsNumeric(s)) expression = ToNumber(s);
                else if (Information.IsDate(s)) expression = Conversions.ToDate(s);
                else return s;
            }
            if (style.Length == 0) return Conversions.ToString(expression);
            if (Array.Exists(NamedFormats, n => string.Equals(n, style, StringComparison.OrdinalIgnoreCase)))
                return Strings.Format(expression, style);
            Scan(style, out bool dateLetters, out bool digits);
            if (expression is DateTime d)
                return digits && !dateLetters ? FormatNumber(d.ToOADate(), style) : FormatDate(d, style, dayOfWeek, weekOfYear);
            if (expression is bool b) expression = b ? -1 : 0;
            if (!(expression is IConvertible) || expression is char) return expression.ToString();
            if (dateLetters && !digits) return FormatDate(DateTime.FromOADate(Conversions.ToDouble(expression)), style, dayOfWeek, weekOfYear);
            return FormatNumber(expression, style);
        }

        // A numeric string as a Decimal, which keeps all its digits, or as a Double where it is out of Decimal's range.
        static object ToNumber(string s)
        {
            try { return Conversions.ToDecimal(s); }
            catch (OverflowException) { return Conversions.ToDouble(s); }
        }

        // Whether the style holds date or time letters, and digit placeholders: a number meets a style of letters
        // only as a date serial, and a date meets a style of digits only as its serial number.
        static void Scan(string style, out bool dateLetters, out bool digits)
        {
            dateLetters = digits = false;
            for (int i = 0; i < style.Length; i++)
            {
                char c = char.ToLowerInvariant(style[i]);
                if (c == '"') { i = style.IndexOf('"', i + 1); if (i < 0) break; }
                else if (c == '\\') i++;
                else if (c == '0' || c == '#') digits = true;
                else if ("dmyhnswqc".IndexOf(c) >= 0) dateLetters = true;
            }
        }

        // ---- dates ----

        enum Kind { Literal, Day, Weekday, Month, Quarter, Year, Hour, Minute, Second, AmPm, GeneralDate, LongTime }

        struct Token
        {
            public Kind Kind; public int Count; public string Text;
            public Token(Kind kind, int count, string text) { Kind = kind; Count = count; Text = text; }
        }

        static string FormatDate(DateTime d, string style, FirstDayOfWeek dayOfWeek, FirstWeekOfYear weekOfYear)
        {
            var dtf = CultureInfo.CurrentCulture.DateTimeFormat;
            var tokens = new List<Token>();
            bool twelveHours = false;
            int i = 0;
            while (i < style.Length)
            {
                char c = style[i];
                char l = char.ToLowerInvariant(c);
                if (c == '"')
                {
                    int end = style.IndexOf('"', i + 1);
                    if (end < 0) end = style.Length;
                    tokens.Add(new Token(Kind.Literal, 0, style.Substring(i + 1, end - i - 1)));
                    i = end + 1;
                    continue;
                }
                if (c == '\\')
                {
                    if (i + 1 < style.Length) tokens.Add(new Token(Kind.Literal, 0, style.Substring(i + 1, 1)));
                    i += 2;
                    continue;
                }
                string ampm = AmPmAt(style, i);
                if (ampm != null)
                {
                    tokens.Add(new Token(Kind.AmPm, 0, ampm));
                    twelveHours = true;
                    i += ampm.Length;
                    continue;
                }
                int n = 1;
                while (i + n < style.Length && char.ToLowerInvariant(style[i + n]) == l) n++;
                switch (l)
                {
                    case 'd': tokens.Add(new Token(Kind.Day, n, null)); break;
                    case 'w': tokens.Add(new Token(Kind.Weekday, n, null)); break;
                    case 'm': tokens.Add(new Token(Kind.Month, n, null)); break;
                    case 'q': tokens.Add(new Token(Kind.Quarter, n, null)); break;
                    case 'y': tokens.Add(new Token(Kind.Year, n, null)); break;
                    case 'h': tokens.Add(new Token(Kind.Hour, n, null)); break;
                    case 'n': tokens.Add(new Token(Kind.Minute, n, null)); break;
                    case 's': tokens.Add(new Token(Kind.Second, n, null)); break;
                    case 'c': tokens.Add(new Token(Kind.GeneralDate, n, null)); break;
                    case 't' when n >= 5: tokens.Add(new Token(Kind.LongTime, n, null)); break;
                    case '/': tokens.Add(new Token(Kind.Literal, 0, Repeat(dtf.DateSeparator, n))); break;
                    case ':': tokens.Add(new Token(Kind.Literal, 0, Repeat(dtf.TimeSeparator, n))); break;
                    default: tokens.Add(new Token(Kind.Literal, 0, style.Substring(i, n))); break;
                }
                i += n;
            }

            // m and mm give the minute right after an hour or right before a second.
            for (int t = 0; t < tokens.Count; t++)
            {
                if (tokens[t].Kind != Kind.Month || tokens[t].Count > 2) continue;
                Kind before = Kind.Literal, after = Kind.Literal;
                for (int b = t - 1; b >= 0 && before == Kind.Literal; b--) before = tokens[b].Kind;
                for (int a = t + 1; a < tokens.Count && after == Kind.Literal; a++) after = tokens[a].Kind;
                if (before == Kind.Hour || after == Kind.Second) tokens[t] = new Token(Kind.Minute, tokens[t].Count, null);
            }

            var sb = new StringBuilder();
            foreach (var t in tokens)
            {
                switch (t.Kind)
                {
                    case Kind.Literal: sb.Append(t.Text); break;
                    case Kind.Day:
                        if (t.Count == 1) sb.Append(d.Day);
                        else if (t.Count == 2) sb.Append(d.Day.ToString("00"));
                        else if (t.Count == 3) sb.Append(dtf.GetAbbreviatedDayName(d.DayOfWeek));
                        else if (t.Count == 4) sb.Append(dtf.GetDayName(d.DayOfWeek));
                        else if (t.Count == 5) sb.Append(d.ToString(dtf.ShortDatePattern, dtf));
                        else sb.Append(d.ToString(dtf.LongDatePattern, dtf));
                        break;
                    case Kind.Weekday:
                        if (t.Count == 1) sb.Append(DateAndTime.Weekday(d, dayOfWeek));
                        else sb.Append(DateAndTime.DatePart(DateInterval.WeekOfYear, d, dayOfWeek, weekOfYear));
                        break;
                    case Kind.Month:
                        if (t.Count == 1) sb.Append(d.Month);
                        else if (t.Count == 2) sb.Append(d.Month.ToString("00"));
                        else if (t.Count == 3) sb.Append(dtf.GetAbbreviatedMonthName(d.Month));
                        else sb.Append(dtf.GetMonthName(d.Month));
                        break;
                    case Kind.Quarter: sb.Append((d.Month + 2) / 3); break;
                    case Kind.Year:
                        if (t.Count == 1) sb.Append(d.DayOfYear);
                        else if (t.Count < 4) sb.Append((d.Year % 100).ToString("00"));
                        else sb.Append(d.Year.ToString("0000"));
                        break;
                    case Kind.Hour:
                        int h = twelveHours ? (d.Hour + 11) % 12 + 1 : d.Hour;
                        sb.Append(t.Count == 1 ? h.ToString() : h.ToString("00"));
                        break;
                    case Kind.Minute: sb.Append(t.Count == 1 ? d.Minute.ToString() : d.Minute.ToString("00")); break;
                    case Kind.Second: sb.Append(t.Count == 1 ? d.Second.ToString() : d.Second.ToString("00")); break;
                    case Kind.AmPm: sb.Append(AmPmText(t.Text, d.Hour < 12, dtf)); break;
                    case Kind.LongTime: sb.Append(d.ToString(dtf.LongTimePattern, dtf)); break;
                    case Kind.GeneralDate:
                        if (d.TimeOfDay == TimeSpan.Zero) sb.Append(d.ToString(dtf.ShortDatePattern, dtf));
                        else if (d.Date == new DateTime(1899, 12, 30)) sb.Append(d.ToString(dtf.LongTimePattern, dtf));
                        else sb.Append(d.ToString(dtf.ShortDatePattern + " " + dtf.LongTimePattern, dtf));
                        break;
                }
            }
            return sb.ToString();
        }

        static string AmPmAt(string style, int i)
        {
            foreach (var m in new[] { "AM/PM", "A/P", "AMPM" })
                if (string.Compare(style, i, m, 0, m.Length, StringComparison.OrdinalIgnoreCase) == 0)
                    return style.Substring(i, m.Length);
            return null;
        }

        static string AmPmText(string marker, bool am, DateTimeFormatInfo dtf)
        {
            if (marker.Length == 4) return am ? dtf.AMDesignator : dtf.PMDesignator;
            string[] parts = marker.Split('/');
            return am ? parts[0] : parts[1];
        }

        static string Repeat(string s, int n)
        {
            var sb = new StringBuilder();
            for (int k = 0; k < n; k++) sb.Append(s);
            return sb.ToString();
        }

        // ---- numbers ----

        static string FormatNumber(object expression, string style)
        {
            var sections = SplitSections(style);
            double dv = Conversions.ToDouble(expression);
            string section = sections[0];
            bool negative = dv < 0;
            if (negative && sections.Count > 1 && sections[1].Length > 0) { section = sections[1]; negative = false; }
            else if (dv == 0 && sections.Count > 2 && sections[2].Length > 0) section = sections[2];

            // The digit placeholders, the literals around them, and the position of the decimal point.
            var parts = new List<string>();   // "0", "#", "." or a literal
            bool grouping = false, percent = false;
            int scale = 0;
            for (int i = 0; i < section.Length; i++)
            {
                char c = section[i];
                if (c == '"')
                {
                    int end = section.IndexOf('"', i + 1);
                    if (end < 0) end = section.Length;
                    parts.Add("L" + section.Substring(i + 1, end - i - 1));
                    i = end;
                }
                else if (c == '\\') { if (i + 1 < section.Length) parts.Add("L" + section[++i]); }
                else if ((c == 'E' || c == 'e') && i + 1 < section.Length && (section[i + 1] == '+' || section[i + 1] == '-'))
                    return Strings.Format(expression, style);
                else if (c == '0' || c == '#') parts.Add(c.ToString());
                else if (c == '.') { if (!parts.Contains(".")) parts.Add("."); }
                else if (c == ',')
                {
                    // Commas right before the decimal point (or the end) divide by 1000; others group thousands.
                    int j = i;
                    while (j + 1 < section.Length && section[j + 1] == ',') j++;
                    bool nextIsDigit = j + 1 < section.Length && (section[j + 1] == '0' || section[j + 1] == '#');
                    if (nextIsDigit && !parts.Contains(".")) grouping = true;
                    else if (!parts.Contains(".")) scale += j - i + 1;
                    i = j;
                }
                else if (c == '%') { percent = true; parts.Add("L%"); }
                else parts.Add("L" + c);
            }

            int point = parts.IndexOf(".");
            int decimals = 0;
            for (int k = point < 0 ? parts.Count : point + 1; k < parts.Count; k++) if (parts[k] == "0" || parts[k] == "#") decimals++;

            string intDigits, fracDigits;
            RoundedDigits(expression, dv, percent, scale, decimals, out intDigits, out fracDigits);
            if (intDigits.Trim('0').Length == 0 && fracDigits.Trim('0').Length == 0) negative = false;

            var nfi = CultureInfo.CurrentCulture.NumberFormat;
            var sb = new StringBuilder();

            // Integer part, right to left; the leftmost placeholder takes any digits left over.
            int intEnd = point < 0 ? parts.Count : point;
            var intOut = new List<string>();
            int di = intDigits.Length - 1;
            int firstPlaceholder = parts.FindIndex(0, intEnd, p => p == "0" || p == "#");
            if (firstPlaceholder < 0 && point >= 0) { parts.Insert(point, "#"); firstPlaceholder = point++; intEnd++; }
            int written = 0;
            for (int k = intEnd - 1; k >= 0; k--)
            {
                string p = parts[k];
                if (p[0] == 'L') { intOut.Add(p.Substring(1)); continue; }
                string digit = "";
                if (k == firstPlaceholder && di >= 0) { digit = intDigits.Substring(0, di + 1); di = -1; }
                else if (di >= 0) digit = intDigits[di--].ToString();
                else if (p == "0") digit = "0";
                if (grouping && digit.Length > 0)
                {
                    var g = new StringBuilder();
                    for (int x = digit.Length - 1; x >= 0; x--)
                    {
                        if (written > 0 && written % 3 == 0) g.Insert(0, nfi.NumberGroupSeparator);
                        g.Insert(0, digit[x]);
                        written++;
                    }
                    digit = g.ToString();
                }
                else written += digit.Length;
                intOut.Add(digit);
            }
            intOut.Reverse();
            foreach (var s in intOut) sb.Append(s);

            // Decimal part, left to right; a trailing # shows no trailing zero.
            if (point >= 0)
            {
                sb.Append(nfi.NumberDecimalSeparator);
                int lastShown = fracDigits.TrimEnd('0').Length;
                int fi = 0;
                for (int k = point + 1; k < parts.Count; k++)
                {
                    string p = parts[k];
                    if (p[0] == 'L') { sb.Append(p.Substring(1)); continue; }
                    if (p == "0" || fi < lastShown) sb.Append(fracDigits[fi]);
                    fi++;
                }
            }
            return negative ? "-" + sb : sb.ToString();
        }

        static List<string> SplitSections(string style)
        {
            var sections = new List<string>();
            var cur = new StringBuilder();
            for (int i = 0; i < style.Length; i++)
            {
                char c = style[i];
                if (c == '"')
                {
                    int end = style.IndexOf('"', i + 1);
                    if (end < 0) end = style.Length - 1;
                    cur.Append(style, i, end - i + 1);
                    i = end;
                }
                else if (c == '\\' && i + 1 < style.Length) { cur.Append(c).Append(style[++i]); }
                else if (c == ';') { sections.Add(cur.ToString()); cur.Clear(); }
                else cur.Append(c);
            }
            sections.Add(cur.ToString());
            return sections;
        }

        // The absolute value, rounded half away from zero to the given decimals, as integer digits (none for 0)
        // and exactly that many decimal digits. Doubles go through Decimal, which keeps their 15 significant digits
        // (Singles their 7), as VB6 did.
        static void RoundedDigits(object expression, double dv, bool percent, int scale, int decimals,
            out string intDigits, out string fracDigits)
        {
            string digits;
            if (Math.Abs(dv) < 7.9e27)
            {
                decimal m = Math.Abs(Convert.ToDecimal(expression));
                if (percent) m *= 100;
                for (int k = 0; k < scale; k++) m /= 1000;
                m = Math.Round(m, Math.Min(decimals, 28), MidpointRounding.AwayFromZero);
                digits = m.ToString("F" + decimals, CultureInfo.InvariantCulture);
            }
            else
            {
                double a = Math.Abs(dv) * (percent ? 100 : 1) / Math.Pow(1000, scale);
                digits = a.ToString("F" + decimals, CultureInfo.InvariantCulture);
            }
            int dot = digits.IndexOf('.');
            intDigits = dot < 0 ? digits : digits.Substring(0, dot);
            fracDigits = dot < 0 ? "" : digits.Substring(dot + 1);
            intDigits = intDigits.TrimStart('0');
        }
    }
}
