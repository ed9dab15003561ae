using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.Caching;
using Newtonsoft.Json.Linq;

namespace OBRIVIA
{
    /// <summary>
    /// The web application's own settings (elvavelConfig): one JSON object in the settings file beside
    /// Web.config, read once and kept in the application cache, where MyCache.SaveSetting changes them.
    /// </summary>
    public class Config
    {
        public const string SettingsCacheKey = "AppSettings";
        public static string SettingsFile = "elvavelConfig.json";
        /// <summary>The name of the connection string (Web.config) of the configuration database, for DataManager.</summary>
        public const string FULLCON = "ApplicationServices";

        public class Setting
        {
            private readonly JToken _token;

            public Setting(JToken token)
            {
                _token = token;
            }

            public string Value
            {
                get
                {
                    return _token is JValue value ? value.Value?.ToString() : _token?.ToString();
                }
                set
                {
                    // Kept in the cached settings (not written to the file): the auto-update check's time and version.
                    if (_token is JValue token) token.Value = value;
                }
            }

            public override string ToString()
            {
                return Value;
            }
        }

        public class SettingCollection : Dictionary<string, Setting>
        {
            public SettingCollection(JObject settings) : base(StringComparer.OrdinalIgnoreCase)
            {
                foreach (var property in settings.Properties())
                    base[property.Name] = new Setting(property.Value);
            }

            /// <summary>The setting, or null where the file has no such key.</summary>
            public new Setting this[string key]
            {
                get
                {
                    return TryGetValue(key, out Setting setting) ? setting : null;
                }
            }

            public bool Contains(string key)
            {
                return ContainsKey(key);
            }

            public void Reload()
            {
                Config.Reload();
            }
        }

        public static SettingCollection AppSettings
        {
            get
            {
                var settings = MemoryCache.Default[SettingsCacheKey] as JObject ?? Reload();
                return new SettingCollection(settings);
            }
        }

        /// <summary>Reads the settings file again and keeps it in the application cache.</summary>
        public static JObject Reload()
        {
            string path = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, SettingsFile);
            var settings = File.Exists(path) ? JObject.Parse(File.ReadAllText(path)) : new JObject();
            MemoryCache.Default.Set(SettingsCacheKey, settings, new CacheItemPolicy { Priority = CacheItemPriority.NotRemovable });
            return settings;
        }
    }
}
