/*
 * Checks a user name and password against a directory. It binds to the configured path with those
 * credentials, then searches for the account. On success it overwrites the stored path with the
 * entry that was found and caches a property of that entry.
 */
using System.DirectoryServices;
using System.Text;
using App.Strings;

namespace OBRIVIA.Utilities.General
{
    public class LDAP
    {
        private string __Path;
        private string __FullName;
        public LDAP(string aPath)
        {
            this.__Path = aPath;
        }

        public bool IsAuthenticated(string aUser, string aPwd)
        {
            // The entry is only bound when NativeObject is read below.
            DirectoryEntry de = new DirectoryEntry(this.__Path,  aUser, aPwd);
            try
            {
                //This will throw exception on invalid credentials
                object Native = de.NativeObject;

                //Search Active Directory for specific stuff
                DirectorySearcher ds = new DirectorySearcher(de);
                // The user name must contain a backslash; only the part after the first one is
                // used. Without a backslash the indexing throws, and the catch returns false.
                ds.Filter = string.Format(StringTable.GetString160(), EscapeFilterValue(aUser.Split('\\')[1]));
                ds.PropertiesToLoad.Add(StringTable.GetString161());
                SearchResult srch = ds.FindOne();
                // Valid credentials still give false when no entry matches the filter.
                if (Util.IsBlank(srch))
                {
                    return false;
                }

                //update instance data
                this.__Path = srch.Path;
                // After a successful call, this instance points at the user's own entry rather
                // than the starting path.
                this.__FullName = System.Convert.ToString(srch.Properties[StringTable.GetString161()][0]);
                return true;

            }
            catch (System.Exception)
            {

                // Every failure, including bad credentials, reports false.
                return false;
            }
        }

        /// <summary>
        /// Escapes the characters that LDAP filter syntax reserves (RFC 4515), so user input cannot
        /// change the filter; for example, "a*b" becomes "a\2ab".
        /// </summary>
        private static string EscapeFilterValue(string value)
        {
            StringBuilder sb = new StringBuilder();
            foreach (char ch in value)
            {
                switch (ch)
                {
                    case '\\':
                        sb.Append("\\5c");
                        break;
                    case '*':
                        sb.Append("\\2a");
                        break;
                    case '(':
                        sb.Append("\\28");
                        break;
                    case ')':
                        sb.Append("\\29");
                        break;
                    case '\0':
                        sb.Append("\\00");
                        break;
                    default:
                        sb.Append(ch);
                        break;
                }
            }
            return sb.ToString();
        }

    }
}
