// string.Replace(string, string, StringComparison) of newer .NET, which the code calls and .NET Framework 4.8 lacks.
static class StringReplaceExtension
{
    public static string Replace(this string s, string oldValue, string newValue, System.StringComparison comparison)
    {
        var sb = new System.Text.StringBuilder();
        int at = 0, i;
        while ((i = s.IndexOf(oldValue, at, comparison)) >= 0) { sb.Append(s, at, i - at).Append(newValue); at = i + oldValue.Length; }
        return sb.Append(s, at, s.Length - at).ToString();
    }
}
