/*
 * Hands out the current HTTP context as an HttpContextBase so that a substitute can be injected.
 * SetCurrentContext stores a replacement context and user name in static, process-wide fields and
 * raises the mock flag. From then on Current returns that replacement, and nothing here ever
 * clears it.
 */
using System.Web;

namespace OBRIVIA.Web
{
    public class HttpContextManager
    {
        private static HttpContextBase _context;
        private static string _contextmockUserName = StringTable.EncodedStrings.GetStringZero();
        public static HttpContextBase Current
        {
            get
            {
                if (_context != null)
                    return _context;

                if (HttpContext.Current == null)
                    return null;

                // With no replacement set, each call wraps the live request context in a new
                // wrapper object.
                return new HttpContextWrapper(HttpContext.Current);
            }
        }
        public static void SetCurrentContext(HttpContextBase context, string userName)
        {
            _context = context;
            _contextmockUserName = userName;
            _IsMock = true;
        }

        public static string GetMockUserName
        {
            get
            {
                return _contextmockUserName;
            }
        }
        private static bool _IsMock = default;
        public static bool IsMockContext
        {
            get
            {
                return _IsMock;
            }
        }
        private static object _CurrentMockConfToken = null;
        public static object MockConfToken {
            get
            {
                return _CurrentMockConfToken;
            }
            set
            {
                _CurrentMockConfToken = value;
            }
        }
    }
}
