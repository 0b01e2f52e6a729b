// Stand-in for the maker's utility library, written from the callers.
using System;
using System.IO;
using System.Linq;
using System.Reflection;

namespace ZalvariaUtil;

public static class Tools
{
    public static string GetApplicationVersionStr() =>
        Assembly.GetEntryAssembly()?.GetName().Version?.ToString() ?? string.Empty;

    public static void BackupFile(string folder, string fileName)
    {
        var source = Path.Combine(folder, fileName);
        if (!File.Exists(source))
            return;
        File.Copy(source, $"{source}.{DateTime.Now:yyyyMMdd_HHmmss}.bak", true);
    }

    public static string Cleaner(this string value) =>
        value == null ? string.Empty : new string(value.Where(c => !char.IsControl(c) && char.GetUnicodeCategory(c) != System.Globalization.UnicodeCategory.Format).ToArray()).Trim();
}
