// Stand-in for the maker's utility library, written from the callers.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace ZalvariaUtil;

public class IniFile
{
    private readonly Dictionary<string, Dictionary<string, string>> sections = new(StringComparer.OrdinalIgnoreCase);

    public IniFile(byte[] content, string commentPrefix)
    {
        var section = string.Empty;
        using var reader = new StreamReader(new MemoryStream(content), Encoding.UTF8, true);
        string line;
        while ((line = reader.ReadLine()) != null)
        {
            line = line.Trim();
            if (line.Length == 0 || (!string.IsNullOrEmpty(commentPrefix) && line.StartsWith(commentPrefix, StringComparison.Ordinal)))
                continue;
            if (line.StartsWith("[") && line.EndsWith("]"))
            {
                section = line.Substring(1, line.Length - 2).Trim();
                continue;
            }
            var equal = line.IndexOf('=');
            if (equal <= 0)
                continue;
            if (!sections.TryGetValue(section, out var keys))
                sections[section] = keys = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            var key = line.Substring(0, equal).Trim();
            if (!keys.ContainsKey(key))
                keys[key] = line.Substring(equal + 1).Trim();
        }
    }

    public string GetValue(string section, string key, string defaultValue) =>
        sections.TryGetValue(section, out var keys) && keys.TryGetValue(key, out var value) ? value : defaultValue;
}
