/*
 * Builds links whose query data is a JSON object. It is turned into UTF-8 bytes, encoded in Base64
 * and put after a fixed prefix. Both methods share the same encoding step, so the receiving side
 * must decode Base64 and parse JSON.
 */
using Newtonsoft.Json.Linq;
using System;
using App.Strings;

namespace OBRIVIA.Utilities.General
{
    public class URL
    {
        public enum PageType
        {
            edit = 1,
            list = 2,
            view = 3
        }
        public static string GetObjectUrlByType(PageType PageType, string ObjectName, string ObjectWhere = "", string Defaults ="",  string SuccessMessage = "", string ErrorMessage="")
        {
            // This value is kept when PageType is not one of the three named members, for example
            // a cast integer.
            string _PageName = StringTable.GetString10();
            switch (PageType)
            {
                case PageType.edit:
                    _PageName = StringTable.GetString162();
                    break;

                case PageType.view:
                    _PageName = StringTable.GetString163();
                    break;

                case PageType.list:
                    _PageName = StringTable.GetString164();
                    break;

            }
            JObject _Data = new JObject();


            // These entries are always present; the optional ones below are left out entirely, not
            // stored empty, when blank.
            _Data.Add(StringTable.GetString165(), StringTable.GetString166());
            _Data.Add(StringTable.GetString167(), _PageName);
            _Data.Add(StringTable.GetString168(), ObjectName);
            _Data.Add(StringTable.GetString169(), StringTable.GetString170());
            if (!Util.IsBlank(ObjectWhere))
            {
                _Data.Add(StringTable.GetString171(), ObjectWhere);
            };

            if (!Util.IsBlank(Defaults))
            {
                _Data.Add(StringTable.GetString172(), Defaults);
            };

            if (!Util.IsBlank(SuccessMessage))
            {
                _Data.Add(StringTable.GetString173(), SuccessMessage);
            };

            if (!Util.IsBlank(ErrorMessage))
            {
                _Data.Add(StringTable.GetString174(), ErrorMessage);
            };

            // JObject.ToString() produces indented JSON, so its whitespace is part of the encoded
            // payload.
            byte[] _Encode = System.Text.Encoding.UTF8.GetBytes(_Data.ToString());
            return StringTable.GetString175() + Convert.ToBase64String(_Encode);
        }

        /// <summary>
        /// Identifies the target by an explicit page name, stored under its own key, instead of
        /// deriving it from a PageType. Here the object name is optional.
        /// </summary>
        public static string GetObjectUrlByName(string PageName, string ObjectName = "", string ObjectWhere = "", string Defaults ="")
        {
            JObject _Data = new JObject();


            // The value stored here differs from the one in GetObjectUrlByType, which marks which
            // kind of link was built.
            _Data.Add(StringTable.GetString165(), StringTable.GetString176());
            _Data.Add(StringTable.GetString177(), PageName);
            _Data.Add(StringTable.GetString169(), StringTable.GetString170());
            if (!Util.IsBlank(ObjectName))
            {
                _Data.Add(StringTable.GetString168(), ObjectName);
            };

            if (!Util.IsBlank(ObjectWhere))
            {
                _Data.Add(StringTable.GetString171(), ObjectWhere);
            };

            if (!Util.IsBlank(Defaults))
            {
                _Data.Add(StringTable.GetString172(), Defaults);
            };

            byte[] _Encode = System.Text.Encoding.UTF8.GetBytes(_Data.ToString());
            return StringTable.GetString175() + Convert.ToBase64String(_Encode);
        }
    }
}
