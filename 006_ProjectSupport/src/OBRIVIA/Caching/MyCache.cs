/*
 * Keeps items in the process-wide MemoryCache.Default through static methods that do nothing, or
 * return null, while the disable flag is set; SaveSetting is the one method that ignores the flag.
 * The flag is read once, when the class is first used, and a missing setting counts as disabled.
 * The three AddItem overloads differ only in the expiration policy they build. SaveSetting changes
 * the settings JObject that Config keeps in the same cache.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Runtime.Caching;
using System.Runtime.CompilerServices;
using System.CodeDom.Compiler;
using System.Web.SessionState;
using System.Xml.Serialization;
using OBRIVIA.Utilities.General;
using System.Security.Principal;
using System.Web;
using Microsoft.Owin;
using Microsoft.Owin.Security;
using Newtonsoft.Json.Linq;



namespace OBRIVIA.Caching
{
    public class MyCache
    {
        /// <summary>
        /// Read once, at type initialization. A missing key gives true, so caching stays off unless
        /// the setting exists. A value that Conversions.ToBoolean cannot read makes the type
        /// initializer throw.
        /// </summary>
        public static bool disable = Config.AppSettings[StringTable.EncodedStrings.GetStringFour()] == null ? true : Conversions.ToBoolean(Config.AppSettings[StringTable.EncodedStrings.GetStringFour()].Value);

        public static void AddItem(string key, object item, int MinutesToExpire = -1)
        {
			if (!disable)
            {
                var policy = new System.Runtime.Caching.CacheItemPolicy();
                policy.Priority = CacheItemPriority.Default;
                // The default -1 means no absolute expiration, so the item stays until it is
                // evicted or removed. Any other value sets an expiry from now; for example, 30
                // expires the item 30 minutes after the add.
                if(MinutesToExpire != -1)
                {
                    policy.AbsoluteExpiration = DateAndTime.Now.AddMinutes(MinutesToExpire);
                }
                
                // MemoryCache.Add keeps an existing entry under the same key and returns false,
                // which is dropped here. Adding again does not replace a value; call RemoveItem
                // first.
                MemoryCache.Default.Add(key, RuntimeHelpers.GetObjectValue(item), policy);
            }
        }

        /// <summary>
        /// A sliding expiration restarts each time the item is read. NotRemovable only keeps memory
        /// pressure from evicting the item; it still expires.
        /// </summary>
        public static void AddItem(string key, object item, TimeSpan slidingExpiration, bool NotRemovable = false)
        {
			if (!disable)
            {
                var policy = new System.Runtime.Caching.CacheItemPolicy();
                policy.SlidingExpiration = slidingExpiration;
                if (NotRemovable)
                {
                    policy.Priority = CacheItemPriority.NotRemovable;
                }
                else
                {
                    policy.Priority = CacheItemPriority.Default;
                }
                MemoryCache.Default.Add(key, RuntimeHelpers.GetObjectValue(item), policy);
            }

        }

        /// <summary>
        /// The caller's policy is used as given, including its priority and expirations.
        /// </summary>
        public static void AddItem(string key, object item, CacheItemPolicy Policy)
        {
			if (!disable)
            {
                MemoryCache.Default.Add(key, RuntimeHelpers.GetObjectValue(item), Policy);
            }
        }

        public static object GetItem(string key)
        {
            object result;
			// A disabled cache reads as empty, so callers must treat null as a miss.
			if (disable)
            {
                result = null;
            }
            else
            {
                result = RuntimeHelpers.GetObjectValue(MemoryCache.Default.Get(key));
            }
            return result;
        }

        public static void RemoveItem(string key)
        {
			if (!disable)
            {
                MemoryCache.Default.Remove(key);
            }
        }

        public static void Clear()
        {
			System.Collections.Generic.List<string> keys;
			try
			{
                
				if (!disable)
				{
					// The keys are copied into a list first, so the removals do not run inside the
					// cache's own enumeration.
					keys = MemoryCache.Default.Select(entry => entry.Key).ToList();
                    foreach (var item in keys)
                    {
                        MemoryCache.Default.Remove(item);
                    }
                }
			}
			catch (Exception ex)
			{
				// Any failure while clearing is swallowed, and keys removed before it stay
				// removed.
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
		}
		public static void SaveSetting(string key, object value)
		{
			try
			{
                // If Config has not cached the settings, the indexer gives null and the next line
                // throws. That exception, like a failed cast, comes out as the
                // InvalidOperationException below.
                JObject settings = ((JObject)MemoryCache.Default[StringTable.EncodedStrings.GetStringFive()]);
                // The cached JObject is changed in place and nothing is written back to the file.
                // An existing value that is an object or an array fails the JValue cast.
                if (settings[key] == null)
				{
					settings[key] = new JValue(value);
				}
				else
				{
                    ((JValue)settings[key]).Value = value;
                }
			}
			catch (Exception exc)
			{
				ProjectData.SetProjectError(exc);
				
				// The original exception is kept as the inner exception.
				throw new InvalidOperationException(StringTable.EncodedStrings.GetStringSix(), exc);
			}
		}
	}
}
