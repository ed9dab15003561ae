/*
 * Static web helpers with no shared state. They decode a Base64 query block into name/value pairs,
 * turn strings into JavaScript string literals or StringTable-built fragments, and rewrite
 * template text by replacing StringTable strings in a fixed order.
 */
using System;
using System.Text.RegularExpressions;
using App.Strings;
using OBRIVIA.Utilities.General;

namespace OBRIVIA.Web;

public class Utilities
{
    /// <summary>
    /// "_Slx+_" is turned back into "/" before Base64 decoding. The UTF-8 text is then split on
    /// "&amp;", and each piece is split at its first "=", so "a=1&amp;b=x=y" gives a→"1" and
    /// b→"x=y".
    /// </summary>
    public static System.Collections.Specialized.NameValueCollection GetEncodedQueryParams(string EncodedBase64params)
    {
        try
        {
            EncodedBase64params = EncodedBase64params.Replace("_Slx+_", "/");
            var Bytes = Convert.FromBase64String(EncodedBase64params);
            string queryStr = System.Text.Encoding.UTF8.GetString(Bytes);

            System.Collections.Specialized.NameValueCollection nv_cll = new System.Collections.Specialized.NameValueCollection();

            foreach (string s in queryStr.Split('&'))
            {
                // A piece with no "=" makes IndexOf return -1 and Substring throw, which surfaces
                // as the InvalidOperationException below. An empty piece from a trailing "&" does
                // the same.
                int index = s.IndexOf("=");
                string key = s.Substring(0, index);
                string value = s.Substring(index + 1);
                // Add keeps duplicate keys and collects their values under the same name.
                nv_cll.Add(key, value);
            }
            return nv_cll;
        }
        catch (Exception ex)
        {
            // Any failure, including null input or bad Base64, is wrapped with the original
            // exception kept as the inner one.
            throw new InvalidOperationException(string.Format("No se pudieron decodificar correctamente los parámetros de la cadena de texto {0}", EncodedBase64params), ex);
        }
    }

    public static string JSEscStr(string value)
    {
        if (Util.IsBlank(value)) return "\"\"";
        // Backslashes are doubled first so the backslashes added by later replacements are not
        // doubled again. For example, a"b becomes "a\"b" with the surrounding quotes included.
        return '"' + value.Replace(@"\", "\\\\").Replace("\"", "\\\"").Replace("\r", "\\r").Replace("\n", "\\n") + '"';
    }

    public static string JSStrToObject(string Str)
    {
        if (Util.IsBlank(Str)) return "\"\"";
        // Each replacement runs on the previous output, so reordering the chain changes the
        // result. Every "=" is replaced.
        return StringTable.GetString9() + Str.Replace(StringTable.GetString9(), StringTable.GetString10()).Replace(StringTable.GetString11(), StringTable.GetString10()).Replace("=", StringTable.GetString12()).Replace(StringTable.GetString13(), StringTable.GetString14()) + StringTable.GetString11();
    }

    public static string TemplateButtonParser(string TemplateStr)
    {
        string template1 = StringTable.GetString15();
        string template2 = StringTable.GetString16();
        string template3 = StringTable.GetString17();
        string template4 = StringTable.GetString18();
        string template5 = StringTable.GetString19();
        string template6 = StringTable.GetString20();
        string template7 = StringTable.GetString21();
        string template8 = StringTable.GetString22();

        string _TemplateStr = TemplateStr;

        // Each test checks the unchanged input, lowercased, while the replacement works on the
        // running result case-insensitively and reads the table string as a regex pattern. Text
        // inserted by an earlier substitution can therefore be matched by a later one.
        if (!Util.IsBlank(_TemplateStr))
        {
            if (TemplateStr.ToLower().Contains(StringTable.GetString23())) _TemplateStr = Regex.Replace(_TemplateStr, StringTable.GetString23(), template6, RegexOptions.IgnoreCase);
            if (TemplateStr.ToLower().Contains(StringTable.GetString24())) _TemplateStr = Regex.Replace(_TemplateStr, StringTable.GetString24(), template1, RegexOptions.IgnoreCase);
            if (TemplateStr.ToLower().Contains(StringTable.GetString25())) _TemplateStr = Regex.Replace(_TemplateStr, StringTable.GetString25(), template2, RegexOptions.IgnoreCase);
            if (TemplateStr.ToLower().Contains(StringTable.GetString26())) _TemplateStr = Regex.Replace(_TemplateStr, StringTable.GetString26(), template3, RegexOptions.IgnoreCase);
            if (TemplateStr.ToLower().Contains(StringTable.GetString27())) _TemplateStr = Regex.Replace(_TemplateStr, StringTable.GetString27(), template4, RegexOptions.IgnoreCase);
            if (TemplateStr.ToLower().Contains(StringTable.GetString28())) _TemplateStr = Regex.Replace(_TemplateStr, StringTable.GetString28(), template5, RegexOptions.IgnoreCase);
            if (TemplateStr.ToLower().Contains(StringTable.GetString29())) _TemplateStr = Regex.Replace(_TemplateStr, StringTable.GetString29(), template7, RegexOptions.IgnoreCase);
            if (TemplateStr.ToLower().Contains(StringTable.GetString30())) _TemplateStr = Regex.Replace(_TemplateStr, StringTable.GetString30(), template8, RegexOptions.IgnoreCase);
        }
        return _TemplateStr;
    }

}
