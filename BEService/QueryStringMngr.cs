using System;
using System.Web;
using System.Web.UI;

/// <summary>
/// The admin settings (such as BE, the signed-in user's id) travel between admin pages in one
/// query value, CFG, holding "KEY=VALUE" pairs separated by ';'.
/// </summary>
public class QueryStringMngr
{
    private QueryStringMngr() { }

    private static string Current(Page page)
    {
        return page.Request.QueryString["CFG"] ?? "";
    }

    /// <summary>The value of one setting in the page's CFG, or null.</summary>
    public static string GetValue(Page page, string key)
    {
        foreach (string pair in Current(page).Split(';'))
        {
            int equals = pair.IndexOf('=');
            if (equals > 0 && string.Equals(pair.Substring(0, equals), key, StringComparison.OrdinalIgnoreCase))
                return pair.Substring(equals + 1);
        }
        return null;
    }

    /// <summary>The page's CFG, to hand on to the next page; url-encoded when encode is true.</summary>
    public static string Add(Page page, bool encode)
    {
        return encode ? HttpUtility.UrlEncode(Current(page)) : Current(page);
    }

    /// <summary>The page's CFG with the setting "KEY=VALUE" added or replaced, url-encoded.</summary>
    public static string Add(Page page, string setting)
    {
        string key = setting.Substring(0, setting.IndexOf('=') + 1);
        string result = setting;
        foreach (string pair in Current(page).Split(';'))
        {
            if (pair.Length > 0 && !pair.StartsWith(key, StringComparison.OrdinalIgnoreCase))
                result = pair + ";" + result;
        }
        return HttpUtility.UrlEncode(result);
    }
}
