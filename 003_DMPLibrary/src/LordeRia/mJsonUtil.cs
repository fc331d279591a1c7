/*
 * Converts between flat JSON-like text and string-to-string dictionaries by splitting strings,
 * without a full parser. decodeJSONListe cuts the text into one piece per object and passes each
 * piece to decodeJSON, which splits on commas and quotes and rejoins commas found inside quoted
 * values. encodeJSONListe writes one dictionary out as a single object.
 */
using System;
using System.Collections.Generic;

namespace LordeRia
{
    public static class mJsonUtil
    {
        public static List<Dictionary<string, string>> decodeJSONListe(string jsonString)
        {
            List<Dictionary<string, string>> dicList = new List<Dictionary<string, string>>();

            // Every [, ] and { is removed, so only a closing brace followed by a comma still marks
            // the end of an object; the last piece keeps its }, which decodeJSON strips.
            jsonString = jsonString.Replace("[", "").Replace("]", "").Replace("{", "");
            string[] ss = jsonString.Split(new string[] { "}," }, StringSplitOptions.None);

            for (int i = 0; i < ss.Length; i++)
            {
                // Empty pieces are skipped, so "" or "[]" yields an empty list.
                if (ss[i].Length > 0)
                {
                    Dictionary<string, string> dicTemp = decodeJSON(ss[i].Substring(1));
                    dicList.Add(dicTemp);
                }
            }

            return dicList;
        }

        public static Dictionary<string, string> decodeJSON(string jsonString)
        {
            Dictionary<string, string> dic = new Dictionary<string, string>();

            jsonString = jsonString.Replace("{", "").Replace("}", "");

            string[] ss = jsonString.Split(',');
            string key = "";
            string value = "";
            // commaFlag marks a value that Split(',') cut in two; while it is set, the next piece
            // is appended after a restored comma.
            bool commaFlag = false;
            bool doublePointActive = false;
            for (int i = 0; i < ss.Length; i++)
            {
                string[] s2 = ss[i].Split('\"');
                bool startInQuotes = commaFlag;
                if (commaFlag)
                {                   
                    value += ",";
                    if (s2.Length > 1)
                    {
                        commaFlag = false;
                    }
                } else {
                    key = "";
                    value = "";
                    doublePointActive = false;
                    commaFlag = false;
                }
                for (int j = 0; j < s2.Length; j++)
                {
                    // Only text outside quotes is trimmed. A piece that starts inside a quoted
                    // value flips which segments those are.
                    if ((j % 2 == 0) != startInQuotes)
                    {
                        s2[j] = s2[j].Trim();
                    }
                    if (s2[j].Length > 0)
                    {
                        if (doublePointActive)
                        {
                            value += s2[j];
                        } else if (s2[j] == ":")
                        {
                            doublePointActive = true;
                            // For "a":"x,y" the first piece splits into "", a, :, x, so the value
                            // continues in the next piece, where y is appended to give x,y.
                            if (j + 2 >= s2.Length)
                            {
                                commaFlag = true;
                            }
                        } else if (s2[j][0] == ':')
                        {
                            // An unquoted value such as 5 in "n":5 arrives as ":5" and is stored
                            // without the colon.
                            doublePointActive = true;
                            value += s2[j].Substring(1).TrimStart();
                        } else
                        {
                            key += s2[j];
                        }
                    }
                }
                if (!commaFlag)
                {
                    // A repeated key overwrites the earlier value, so the last one wins.
                    dic[key] = value;
                }
            }

            return dic;
        }

        public static string encodeJSONListe(Dictionary<string, string> dic)
        {
            string result = "{ ";

            bool firstItem = true;
            foreach (KeyValuePair<string, string> item in dic)
            {
                if (!firstItem)
                {
                    result += ",";
                }
                result += "\"" + item.Key + "\":";
                // A value that starts with "{" and ends with "}" is written unquoted, so nested
                // objects stay unquoted; other values are quoted and escaped, and null is written as null.
                if (item.Value == null)
                {
                    result += "null";
                }
                else if (item.Value.StartsWith("{") && item.Value.EndsWith("}"))
                {
                    result += item.Value;
                }
                else
                {
                    // Backslashes are doubled before quotes are escaped, so the backslashes added
                    // for quotes are not doubled again. Keys are written unescaped.
                    result += "\"" + item.Value.Replace("\\", "\\\\").Replace("\"", "\\\"") + "\"";
                }
                firstItem = false;
            }
            // An empty dictionary gives "{  }".
            result += " }";

            return result;
        }
    }
}
