/*
 * Gives each signed-in user a key/value store kept in MemoryCache.Default as a BaseCollection, in
 * place of ASP.NET session state. GetCurrentSession takes the user's name from the OWIN
 * authentication of the current HttpContext, and UserSession creates that user's collection on
 * first use. Because the key depends only on the user name, every browser of the same user shares
 * one collection. The collection has no expiration, so it stays until it is evicted. The disable
 * flag works as in MyCache but comes from its own setting.
 */
using System;
using System.Collections.Generic;
using System.Web;
using OBRIVIA.Utilities.General;
using Microsoft.Owin;
using Microsoft.Owin.Security;
using Newtonsoft.Json;
using System.Runtime.Caching;
using System.Runtime.CompilerServices;
using System.CodeDom.Compiler;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic;
using System.Web.SessionState;
using System.Xml.Serialization;

namespace OBRIVIA.Web
{
	public class MySession : System.Web.SessionState.IRequiresSessionState
	{
		/// <summary>The key of the user's configuration token in the user's session.</summary>
		public const string ConfTokenPassKey = "ConfToken";

		public static bool disable = Config.AppSettings[StringTable.EncodedStrings.GetStringOne()] == null ? true : Conversions.ToBoolean(Config.AppSettings[StringTable.EncodedStrings.GetStringOne()].Value);

		public static void AddItem(string key, object item)
		{
            if (!disable)
            {
                GetCurrentSession().Add(key,RuntimeHelpers.GetObjectValue(item));
            }
		}

		/// <summary>
		/// This only checks that a current HttpContext exists, not that a user is signed in, so
		/// later calls can still throw when it is true.
		/// </summary>
		public static bool HasSession
		{
			get
			{
				bool hasSession;
				if (!disable)
				{
					if (HttpContextManager.Current == null)
					{
						hasSession = false;
					}
					else
					{
						hasSession = true;
					}
				}
				else
				{
					hasSession = false;
				}
				return hasSession;
			}
		}
        [SpecialName]
        private static BaseCollection GetCurrentSession()
        {
            string name = Security.getIdentity(System.Web.HttpContextBaseExtensions.GetOwinContext(HttpContextManager.Current).Authentication.User).Name;
            // The | operator evaluates both sides, and CompareString treats null as an empty
            // string, so a null name does not throw here. A null name, or one equal to
            // GetStringZero's text, is refused.
            if ((name == null) | Operators.CompareString(name, StringTable.EncodedStrings.GetStringZero(), false) == 0)
            {
                throw new InvalidOperationException(StringTable.EncodedStrings.GetStringTwo());
            }
            return UserSession(name);
        }

        public static BaseCollection UserSession(System.Object UserName)
		{
            
			// The cache key is the user name followed by a fixed suffix, so these collections
			// share MemoryCache.Default with MyCache items under separate keys.
			UserName = Operators.ConcatenateObject(UserName, StringTable.EncodedStrings.GetStringThree());
			// The check and the add are not atomic. Add never replaces an existing entry, though,
			// and the return reads whatever is stored, so concurrent first calls end up with the
			// same collection.
			if (RuntimeHelpers.GetObjectValue(MemoryCache.Default[Conversions.ToString(UserName)]) == null)
			{
			    var policy = new System.Runtime.Caching.CacheItemPolicy();
                policy.Priority = CacheItemPriority.Default;
                MemoryCache.Default.Add(Conversions.ToString(UserName), new BaseCollection(), policy);
			}
			return (BaseCollection)MemoryCache.Default[Conversions.ToString(UserName)];
		}

		public static object GetItem(string key)
		{
			object result;
			if (disable)
			{
				result = null;
			}
			else
			{
				result = RuntimeHelpers.GetObjectValue(GetCurrentSession()[key]);
			}
			return result;
		}

		public static void RemoveItem(string key)
		{
            if (!disable)
            {
                GetCurrentSession().Remove(key);
            }
		}

		public static void Clear()
		{
			try
			{
					// Failures, including a request with no signed-in user, are swallowed.
					if (!disable)
				{
                    GetCurrentSession().Clear();
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Any failure, for example no signed-in user, gives false instead of throwing, unlike
		/// GetItem.
		/// </summary>
		public static bool Contains(string Key)
		{
			bool result;
			try
			{
				if (disable)
				{
					result = false;
				}
				else
				{
                    if (GetCurrentSession().ContainsKey(Key))
					{
						result = true;
					}
					else
					{
						result = false;
					}
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				result = false;
				ProjectData.ClearProjectError();
			}
			return result;
		}
	}
}
