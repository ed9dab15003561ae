/*
 * Converts values, rows, tables, JSON arrays and object lists into SQL literal text or into keyed
 * collections, and rewrites SQL text by splitting off and rebuilding ordering clauses, building a
 * count query and inserting extra WHERE conditions. The WHERE rewriting repeatedly asks
 * WhereAnalisis for the next nested subquery, swaps it for a numbered placeholder, edits the outer
 * text, then puts the subqueries back in order. AddTableToWhere goes further: WhereToStruct parses
 * the flat condition list into WhereStruct items, column names get a table prefix, and
 * StructToWhere rejoins them. Every keyword, pattern, quote and separator comes from StringTable
 * getters, so the exact SQL produced depends on that table. DataRowToList hands path building and
 * link creation to a dynamically typed configuration object through the private call-site helpers.
 */
using System;
using System.IO;
using System.CodeDom;
using System.Collections;
using System.Data;
using System.Data.Common;
using System.Reflection;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Runtime.CompilerServices;
using Microsoft.CSharp.RuntimeBinder;
using Newtonsoft.Json.Linq;
using System.Text;
using System.Text.RegularExpressions;
using OBRIVIA.Utilities.General;
using App.Strings;

namespace OBRIVIA.Utilities.SQL
{
    /// <summary>
    /// Most members are static. AddTableToWhere, AddTableToWhereSimple and StructToWhere are
    /// instance methods, so callers need an instance for them even though the class keeps no fields
    /// of its own.
    /// </summary>
    public class SQLUtilities
    {
        #region  Methodos de Utilidad para SQL
        /// <summary>
        /// Returns the GetString34 text when the value's text is blank. Otherwise it returns a
        /// prefix, the date formatted with one of two patterns, and the shared GetString37 suffix.
        /// The catch takes every failure, including a null argument or text that is not a date, and
        /// returns the GetString10 text instead of throwing.
        /// </summary>
        public static string ConvertToSQLDate(object aDate)
        {

            try
            {
                if (Util.IsBlank(aDate.ToString()))
                {
                    return StringTable.GetString34();
                }
                // The millisecond test picks both the prefix and the format pattern. A value with
                // zero milliseconds uses GetString35 and GetString36; any other value uses
                // GetString38 and GetString39.
                if (Convert.ToDateTime(aDate).Millisecond == 0)
                {
                    return StringTable.GetString35() + DateTime.Parse(aDate.ToString()).ToString(StringTable.GetString36()) + StringTable.GetString37();
                }
                else
                {
                    return StringTable.GetString38() + DateTime.Parse(aDate.ToString()).ToString(StringTable.GetString39()) + StringTable.GetString37();
                }
            }
            catch (Exception)
            {
                return StringTable.GetString10();
            }
        }

        /// <summary>
        /// The type name is lowercased first and then tested by substring containment in a fixed
        /// order, so the first matching branch wins. type must not be null, because ToLower runs
        /// before any check and nothing here catches. Any type that matches no branch returns the
        /// original object unchanged.
        /// </summary>
        public static object ParseSQLValue(object val, string type, bool withQuotes = false)
        {
            type = type.ToLower();
            if (Util.IsBlank(val))
            {
                // A blank value becomes the GetString4 text whatever the type, so the type tests
                // below only see values that have content.
                val = StringTable.GetString4();
            }
            else
            {
                if (type.Contains(StringTable.GetString40()))
                {
                    // The value's text goes through DateTime.Parse with no catch here. Text that
                    // is not a date throws FormatException to the caller.
                    val = StringTable.GetString41() + DateTime.Parse(val.ToString()).ToString(StringTable.GetString42()) + StringTable.GetString43();
                }
                else if (type.Contains(StringTable.GetString44()) || type.Contains(StringTable.GetString45()))
                {
                    // With withQuotes the escaped text is also wrapped in GetString5 on both
                    // sides. The escaping itself, every GetString5 replaced by GetString46, is
                    // applied in both branches.
                    if (withQuotes)
                    { val = StringTable.GetString5() + val.ToString().Replace(StringTable.GetString5(), StringTable.GetString46()) + StringTable.GetString5(); }
                    else
                    {
                        val = val.ToString().Replace(StringTable.GetString5(), StringTable.GetString46());
                    }
                }
                else if (type.Contains(StringTable.GetString47()) || type.Contains(StringTable.GetString48()))
                {
                    // For this numeric-like branch only one substitution is made, GetString14 to
                    // GetString49. The result is a string, not a number.
                    val = val.ToString().Replace(StringTable.GetString14(), StringTable.GetString49());
                }
                else if (type.Contains(StringTable.GetString50()))
                {
                    // The value is turned into the integers 1 or 0 through Util.ConvertToBoolean.
                    // The return is a boxed int, not text.
                    if (Util.ConvertToBoolean(val))
                    {
                        val = 1;
                    }
                    else
                    {
                        val = 0;
                    }
                }
            }
            return val;
        }

        /// <summary>
        /// Column names come from the public properties of the first element only. Each
        /// Columns.Add(name) creates a string-typed column, so every copied value is stored
        /// converted to that column type. Any failure, such as a null element or a later element
        /// whose type lacks those properties, is wrapped in InvalidOperationException with the
        /// GetString51 message.
        /// </summary>
        public static DataTable ArrayToDatatable(object[] arr)
        {
            try
            {
                DataTable dt = new DataTable();

                //Return if the array is empty
                if (arr.Length == 0)
                {
                    return dt;
                }

                //Parse the row object to get the structure of the datarow
                foreach (PropertyInfo pInfo in arr[0].GetType().GetProperties())
                {
                    //Adding columns to the table
                    dt.Columns.Add(pInfo.Name);
                }

                // Each row reads the first element's property list again. PropertyInfo.GetValue is
                // then called on arr[i], which throws when arr[i] is not an instance of that
                // declaring type.
                for (int i = 0; i <= arr.Length - 1; i++)
                {
                    DataRow row = dt.NewRow();
                    foreach (PropertyInfo pInfo in arr[0].GetType().GetProperties())
                    {
                        //Copy the values
                        row[pInfo.Name] = pInfo.GetValue(arr[i]);
                    }
                    //Add the row to the list
                    dt.Rows.Add(row);
                }

                return dt;
            }
            catch (Exception ex)
            {
                throw new InvalidOperationException(StringTable.GetString51(), ex);
            }
        }

        /// <summary>
        /// The first object in the array fixes the columns. A later object that has a name the
        /// first lacked throws ArgumentException when the row is filled. A later object that lacks
        /// a name leaves that cell at the row default, DBNull. Every element must be a JObject and
        /// every child a JProperty, or the casts throw; all errors are wrapped with the GetString52
        /// message.
        /// </summary>
        public static DataTable JSONToDatatable(string JSON)
        {
            try
            {
                DataTable dt = new DataTable();

                JArray array = JArray.Parse(JSON);

                //Create the structure based on the first row
                bool bCreated = true;
                // bCreated starts true and is cleared once the first object's names have become
                // columns. Later objects therefore only fill rows.
                foreach (JToken row in array)
                {
                    List<JToken> tokens = ((JObject)row).Children().ToList();
                    if (bCreated)
                    {
                        foreach (JToken field in tokens)
                        {
                            JProperty prop = (JProperty)field;
                            dt.Columns.Add(prop.Name);
                        }
                        bCreated = false;
                    }

                    DataRow dr = dt.NewRow();

                    foreach (JToken field in tokens)
                    {
                        JProperty prop = (JProperty)field;
                        // Blank values are stored as DBNull.Value. Other tokens are stored into
                        // the string-typed column, so the cell holds the token converted to that
                        // column type.
                        if (Util.IsBlank(prop.Value))
                        {
                            dr[prop.Name] = DBNull.Value;
                        }
                        else
                        {
                            dr[prop.Name] = prop.Value;
                        }
                    }
                    dt.Rows.Add(dr);
                }
                return dt;
            }
            catch (Exception ex)
            {
                throw new InvalidOperationException(StringTable.GetString52(), ex);
            }
        }

        /// <summary>
        /// Writes the text with StreamWriter's default UTF-8 encoding and rewinds to position 0 so
        /// a reader starts at the first byte. The writer is not disposed, because disposing it
        /// would also close the MemoryStream. The caller owns and must dispose the returned stream.
        /// </summary>
        public static Stream GenerateStreamFromString(string s)
        {
            MemoryStream stream = new MemoryStream();
            StreamWriter writer = new StreamWriter(stream);
            writer.Write(s);
            writer.Flush();
            stream.Position = 0;
            return stream;
        }

        /// <summary>
        /// Same conversion as the object[] overload but for any IList. Count &lt;= 0 returns an
        /// empty table with no columns, and the first element again decides the columns for all
        /// rows.
        /// </summary>
        public static DataTable ArrayToDatatable(IList arr)
        {
            try
            {
                DataTable dt = new DataTable();

                //Return if the array is empty
                if (arr.Count <= 0)
                {
                    return dt;
                }

                //Parse the row object to get the structure of the datarow
                foreach (PropertyInfo pInfo in arr[0].GetType().GetProperties())
                {
                    //Adding columns to the table
                    dt.Columns.Add(pInfo.Name);
                }

                for (int i = 0; i <= arr.Count - 1; i++)
                {
                    DataRow row = dt.NewRow();
                    foreach (PropertyInfo pInfo in arr[0].GetType().GetProperties())
                    {
                        //Copy the values
                        row[pInfo.Name] = pInfo.GetValue(arr[i]);
                    }
                    //Add the row to the list
                    dt.Rows.Add(row);
                }

                return dt;
            }
            catch (Exception ex)
            {
                throw new InvalidOperationException(StringTable.GetString51(), ex);
            }
        }

        /// <summary>
        /// Each table becomes one entry keyed by its TableName, holding the list that
        /// DataTableToList builds. Failures arrive already wrapped by the inner methods and are
        /// wrapped again here with the GetString53 message, so the original error sits a few
        /// InnerException levels down.
        /// </summary>
        public static BaseCollection DataSetToList(DataSet ds, object ConfToken)
        {
            try
            {
                BaseCollection resp = new BaseCollection();

                foreach (DataTable table in ds.Tables)
                {
                    resp.Add(table.TableName, DataTableToList(table, ConfToken));
                }

                return resp;
            }
            catch (Exception ex)
            {
                throw new InvalidOperationException(StringTable.GetString53(), ex);
            }
        }

        /// <summary>
        /// Builds one BaseCollection per row, in the table's row order. ConfToken is passed through
        /// unchanged to DataRowToList for each row.
        /// </summary>
        public static List<BaseCollection> DataTableToList(DataTable dt, object ConfToken)
        {
            try
            {
                List<BaseCollection> bc = new List<BaseCollection>();
                foreach (DataRow dr in dt.Rows)
                {
                    bc.Add(DataRowToList(dr, ConfToken));
                }
                return bc;
            }
            catch (Exception ex)
            {
                throw new InvalidOperationException(StringTable.GetString53(), ex);
            }
        }

        /// <summary>
        /// Each column yields at most one entry, keyed by column name or, for multi-link columns,
        /// by a shorter name. Date values are formatted with GetString54 and parsed back, so they
        /// keep only the precision that format keeps. Columns whose lowercased name starts with
        /// GetString55 and whose value is not blank are treated as file references. Every other
        /// column is copied as is. ConfToken is dynamic, so a missing member or a wrong shape fails
        /// only at run time and is wrapped with the GetString79 message.
        /// </summary>
        public static BaseCollection DataRowToList(DataRow dr, dynamic ConfToken)
        {
            try
            {
                BaseCollection resp = new BaseCollection();

                foreach (DataColumn dc in dr.Table.Columns)
                {
                    bool bGetLinks = false;
                    string Type = StringTable.GetString10();
                    string FieldNameMultiple = dc.ColumnName;
                    // The test is on the runtime type's full name lowercased, matched against the
                    // same GetString40 token ParseSQLValue uses for date types. The cast on the
                    // next line assumes such a value really is a DateTime.
                    if (dr[dc].GetType().ToString().ToLower().Contains(StringTable.GetString40()))
                    {
                        resp.Add(dc.ColumnName, DateTime.Parse(((DateTime)dr[dc]).ToString(StringTable.GetString54())));
                        continue;
                    }
                    if (dc.ColumnName.ToLower().StartsWith(StringTable.GetString55()) && !Util.IsBlank(dr[dc]))
                    {
                        // Calls a static Util member named by GetString56 with ConfToken and
                        // treats the result as a bool. When it is true, no Download is built and
                        // the column's text is stored with the GetString78 prefix instead.
                        if (!InvokeStaticMember(typeof(Util), StringTable.GetString56(), ConfToken))
                        {
                            Download fd = new Download();
                            // The lowercased name is split on the characters of GetString13 into
                            // at most three parts. Exactly three parts mean a configured-folder
                            // column: part 1 picks an entry from ConfToken's GetString58 member,
                            // and part 2 picks an entry from that entry's GetString57 member,
                            // giving FolderParam.
                            if (dc.ColumnName.ToLower().Split(StringTable.GetString13().ToCharArray(), 3).Length ==3)
                            {
                                dynamic FolderParam = GetDynamicMember(GetDynamicMember(ConfToken, StringTable.GetString58())[dc.ColumnName.ToLower().Split(StringTable.GetString13().ToCharArray(), 3)[1]], StringTable.GetString57())[dc.ColumnName.ToLower().Split(StringTable.GetString13().ToCharArray(), 3)[2]];
                                string WorkingMode = GetDynamicMember(FolderParam, StringTable.GetString59()) as string;
                                // FolderParam's GetString59 text selects how the path is built. It
                                // is either a ConfToken method (GetString63, or GetString67 as the
                                // fallback), a folder from FolderParam joined with the value, or
                                // the raw value itself.
                                if (WorkingMode == StringTable.GetString60())
                                {
                                    fd.Path = (string)InvokeDynamicMember(ConfToken, StringTable.GetString63(), dr[dc].ToString());
                                }
                                else if (WorkingMode == StringTable.GetString61())
                                {
                                    // The folder gets a trailing GetString6 when it lacks one, so
                                    // appending the stored value does not run two segments
                                    // together. The folder then goes through the GetString65
                                    // method of ConfToken's GetString66 member before the value is
                                    // concatenated.
                                    string Folder = (string)GetDynamicMember(FolderParam, StringTable.GetString64());
                                    if (!Folder.EndsWith(StringTable.GetString6()))
                                    {
                                        Folder = Folder + StringTable.GetString6();
                                    }
                                    fd.Path = (string)(InvokeDynamicMember(GetDynamicMember(ConfToken, StringTable.GetString66()), StringTable.GetString65(), Folder) + dr[dc].ToString());
                                }
                                else if (WorkingMode == StringTable.GetString62())
                                {
                                    fd.Path = (dr[dc].ToString());
                                }
                                else
                                {
                                    fd.Path = (string)InvokeDynamicMember(ConfToken, StringTable.GetString67(), dr[dc].ToString());
                                }
                            }
                            else if (dc.ColumnName.ToLower().StartsWith(StringTable.GetString68()))
                            {
                                // Names with the GetString68 prefix produce a multi-link entry.
                                // When the name also contains GetString69, the text before the
                                // first '_' becomes the output key and the text after it becomes
                                // Type. For example, "photo_200x100" gives key "photo" and Type
                                // "200x100", and both sides of 'x' parse as int, so Type is kept
                                // only if the GetString70 and GetString71 checks also pass.
                                // "photo_200xabc" fails the parse and Type is reset to
                                // GetString10.
                                bGetLinks = true;
                                if (dc.ColumnName.Length > 0 && dc.ColumnName.Contains(StringTable.GetString69()))
                                {
                                    FieldNameMultiple = dc.ColumnName.Split('_')[0];
                                    Type = dc.ColumnName.Split('_')[1];
                                    if (Type.Contains(StringTable.GetString70()) && !Type.Contains(StringTable.GetString71()))
                                    {
                                        int w;
                                        int h;
                                        if (!int.TryParse(Type.Split('x')[0], out w) || !int.TryParse(Type.Split('x')[1], out h))
                                        {
                                            Type = StringTable.GetString10();
                                        }
                                    }
                                    else
                                    {
                                        Type = StringTable.GetString10();
                                    }
                                }
                                fd.Path = (string)InvokeDynamicMember(ConfToken, StringTable.GetString63(), dr[dc].ToString());
                            }
                            else if (dc.ColumnName.ToLower().StartsWith(StringTable.GetString72()))
                            {
                                fd.Path = (string)InvokeDynamicMember(ConfToken, StringTable.GetString63(), dr[dc].ToString());
                            }
                            else if (dc.ColumnName.ToLower().StartsWith(StringTable.GetString73()))
                            {
                                fd.Path = (string)InvokeDynamicMember(ConfToken, StringTable.GetString74(), dr[dc].ToString());
                            }
                            else if (dc.ColumnName.ToLower().StartsWith(StringTable.GetString75()))
                            {
                                // Columns with the GetString75 prefix never get a Download link.
                                // The value's GetString67 path goes through Util's GetString77
                                // member, and the result is handed with the column name to resp's
                                // own GetString76 method. That call is the only way such a column
                                // reaches resp, because the check before the link step skips these
                                // names.
                                InvokeDynamicAction(resp, StringTable.GetString76(), dc.ColumnName, InvokeStaticMember(typeof(Util), StringTable.GetString77(), InvokeDynamicMember(ConfToken, StringTable.GetString67(), dr[dc].ToString())));
                            }
                            else
                            {
                                fd.Path = (string)InvokeDynamicMember(ConfToken, StringTable.GetString67(), dr[dc].ToString());
                            }
                            // Every link built here keeps its file after download and expires one
                            // hour after the current local time.
                            fd.DeleteAfterDownload = false;
                            fd.ExpiredDate = DateTime.Now.AddHours(1);
                            if (bGetLinks)
                            {
                                // Multi-link columns are stored under FieldNameMultiple, the part
                                // before '_', and request GetLink with the link flag and the
                                // parsed Type. Other columns use their full column name and
                                // GetLink(false, null).
                                resp.Add(FieldNameMultiple, fd.GetLink(bGetLinks, Type));
                            }
                            else if (!dc.ColumnName.ToLower().StartsWith(StringTable.GetString75()))
                            {
                                resp.Add(dc.ColumnName, fd.GetLink(false, null));
                            }
                        }
                        else
                        {
                            resp.Add(dc.ColumnName, StringTable.GetString78() + dr[dc]?.ToString());
                        }
                    }
                    else
                    {
                        resp.Add(dc.ColumnName, dr[dc]);
                    }
                }

                return resp;
            }
            catch (Exception ex)
            {
                throw new InvalidOperationException(StringTable.GetString79(), ex);
            }
        }

        /// <summary>
        /// Reads a member by name with the same runtime binding as `target.name` on a dynamic
        /// value. The binder checks accessibility as seen from SQLUtilities. A new call site is
        /// created on every call, and a missing member throws RuntimeBinderException.
        /// </summary>
        private static dynamic GetDynamicMember(object target, string name)
        {
            CallSite<Func<CallSite, object, object>> site = CallSite<Func<CallSite, object, object>>.Create(
                Microsoft.CSharp.RuntimeBinder.Binder.GetMember(CSharpBinderFlags.None, name, typeof(SQLUtilities),
                    new[] { CSharpArgumentInfo.Create(CSharpArgumentInfoFlags.None, null) }));
            return site.Target(site, target);
        }

        /// <summary>
        /// Calls an instance method by name with one argument through the runtime binder and
        /// returns its result as dynamic. Overloads are resolved against the runtime types of
        /// target and arg.
        /// </summary>
        private static dynamic InvokeDynamicMember(object target, string name, object arg)
        {
            CallSite<Func<CallSite, object, object, object>> site = CallSite<Func<CallSite, object, object, object>>.Create(
                Microsoft.CSharp.RuntimeBinder.Binder.InvokeMember(CSharpBinderFlags.None, name, null, typeof(SQLUtilities),
                    new[]
                    {
                        CSharpArgumentInfo.Create(CSharpArgumentInfoFlags.None, null),
                        CSharpArgumentInfo.Create(CSharpArgumentInfoFlags.None, null)
                    }));
            return site.Target(site, target, arg);
        }

        /// <summary>
        /// Same as InvokeDynamicMember, but for two arguments. ResultDiscarded lets the binder pick
        /// a method whose result, if any, is thrown away, which allows void methods.
        /// </summary>
        private static void InvokeDynamicAction(object target, string name, object arg1, object arg2)
        {
            CallSite<Action<CallSite, object, object, object>> site = CallSite<Action<CallSite, object, object, object>>.Create(
                Microsoft.CSharp.RuntimeBinder.Binder.InvokeMember(CSharpBinderFlags.ResultDiscarded, name, null, typeof(SQLUtilities),
                    new[]
                    {
                        CSharpArgumentInfo.Create(CSharpArgumentInfoFlags.None, null),
                        CSharpArgumentInfo.Create(CSharpArgumentInfoFlags.None, null),
                        CSharpArgumentInfo.Create(CSharpArgumentInfoFlags.None, null)
                    }));
            site.Target(site, target, arg1, arg2);
        }

        /// <summary>
        /// UseCompileTimeType together with IsStaticType makes the binder treat the first argument
        /// as the type itself. The call therefore resolves to a static method declared on type,
        /// with arg as its only parameter.
        /// </summary>
        private static dynamic InvokeStaticMember(Type type, string name, object arg)
        {
            CallSite<Func<CallSite, Type, object, object>> site = CallSite<Func<CallSite, Type, object, object>>.Create(
                Microsoft.CSharp.RuntimeBinder.Binder.InvokeMember(CSharpBinderFlags.None, name, null, typeof(SQLUtilities),
                    new[]
                    {
                        CSharpArgumentInfo.Create(CSharpArgumentInfoFlags.UseCompileTimeType | CSharpArgumentInfoFlags.IsStaticType, null),
                        CSharpArgumentInfo.Create(CSharpArgumentInfoFlags.None, null)
                    }));
            return site.Target(site, type, arg);
        }

        /// <summary>
        /// T needs a public parameterless constructor for Activator.CreateInstance. Each column is
        /// matched to a public instance property case-insensitively, and SetValue assigns the cell
        /// with no conversion, so column and property types must be compatible or ArgumentException
        /// is thrown. Every failure is wrapped with the GetString80 message.
        /// </summary>
        public static List<T> DataTableToTypedList<T>(DataTable dt)
        {
            try
            {
                List<T> resp = new List<T>();
                Type tipo = typeof(T);

                Dictionary<string, PropertyInfo> mapDictionary = new Dictionary<string, PropertyInfo>(dt.Columns.Count);

                BindingFlags flags = BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase;

                foreach (DataRow dr in dt.Rows)
                {
                    //Using reflection to retrieve the properties, instead of the configured properties of the model
                    object Objeto = Activator.CreateInstance(tipo);

                    foreach (DataColumn dc in dt.Columns)
                    {
                        // The lookup result is cached per column name, including null for columns
                        // with no matching property. Each column costs one reflection call for the
                        // whole table, and unmatched columns are skipped on later rows.
                        if (mapDictionary.ContainsKey(dc.ColumnName) == false)
                        {
                            // With IgnoreCase, two public properties whose names differ only in
                            // case make GetProperty throw AmbiguousMatchException.
                            PropertyInfo propertyInfo = tipo.GetProperty(dc.ColumnName, flags);
                            mapDictionary.Add(dc.ColumnName, propertyInfo);
                        }

                        // DBNull cells are skipped, so the property keeps whatever value the
                        // constructor gave it.
                        if (mapDictionary[dc.ColumnName] != null && !dr[dc].Equals(DBNull.Value))
                        {
                            mapDictionary[dc.ColumnName].SetValue(Objeto, dr[dc]);
                        }
                    }
                    resp.Add((T)Objeto);
                }

                return resp;
            }
            catch (Exception ex)
            {
                throw new InvalidOperationException(StringTable.GetString80(), ex);
            }
        }

        /// <summary>
        /// Describes one column as GetTableSchema reports it: the column name, the full name of its
        /// .NET type, and DataColumn.MaxLength, which is -1 when the column has no length limit.
        /// </summary>
        [System.Serializable()]
        public class FieldData
        {
            public string FieldName;
            public string FieldType;
            public int Length;

            public FieldData()
            {

            }
        }

        /// <summary>
        /// Mode is read as a part and a count separated by a comma, after every GetString81 is
        /// removed. The result is today's date at midnight shifted by that many days, years or
        /// months. A blank Mode, an unknown part, a missing count or a count that fails to convert
        /// all give today at midnight; failures reach that through the catch.
        /// </summary>
        public static DateTime GetDatePart(string Mode)
        {
            DateTime aDate;
            try
            {
                if (Util.IsBlank(Mode))
                {
                    aDate = DateTime.Now;
                    aDate = aDate.Date;
                    return aDate;
                }
                Mode = Mode.Replace(StringTable.GetString81(), StringTable.GetString10());
                string DatePart = Mode.Split(',')[0];
                if (DatePart == StringTable.GetString82())
                {
                    aDate = DateTime.Now;
                    aDate = aDate.Date;
                    return aDate.AddDays(Convert.ToDouble(Mode.Split(',')[1]));
                }
                else if (DatePart == StringTable.GetString83())
                {
                    aDate = DateTime.Now;
                    aDate = aDate.Date;
                    return aDate.AddYears(Convert.ToInt32(Mode.Split(',')[1]));
                }
                else if (DatePart == StringTable.GetString84())
                {
                    aDate = DateTime.Now;
                    aDate = aDate.Date;
                    return aDate.AddMonths(Convert.ToInt32(Mode.Split(',')[1]));
                }
                else
                {
                    aDate = DateTime.Now;
                    return aDate.Date;
                }
            }
            catch (Exception)
            {
                aDate = DateTime.Now;
                return aDate.Date;
            }
        }

        /// <summary>
        /// Looks for the first GetString85 in the lowercased text but cuts the original, so the
        /// returned tail keeps its case. SQLSentence is passed by ref and is truncated in place.
        /// For a 40-character sentence with the match at 25, it returns characters 25 to 39 and
        /// leaves characters 0 to 24 in SQLSentence. A match at position 0 is treated like no
        /// match.
        /// </summary>
        public static string ProcessOrderBy(ref string SQLSentence)
        {
            int OrderByPosition;
            string Result;
            OrderByPosition = SQLSentence.ToLower().IndexOf(StringTable.GetString85());
            Result = StringTable.GetString10();
            if (OrderByPosition > 0)
            {
                Result = SQLSentence.Substring(OrderByPosition);
                SQLSentence = SQLSentence.Substring(0, OrderByPosition);
            }
            return Result;
        }

        /// <summary>
        /// Removes every match of the GetString86 pattern, case-insensitive and multiline, by
        /// replacing it with GetString10. On failure the original exception is dropped, and the new
        /// message is GetString87 followed by the sentence text.
        /// </summary>
        public static string RemoveOrderBy(string SqlSentence)
        {
            try
            {
                Regex OrderByPattern = new Regex(StringTable.GetString86(), RegexOptions.IgnoreCase | RegexOptions.Multiline);
                if (OrderByPattern.IsMatch(SqlSentence))
                {
                    return OrderByPattern.Replace(SqlSentence, StringTable.GetString10());
                }
                else
                {
                    return SqlSentence;
                }
            }
            catch (Exception)
            {
                throw new InvalidOperationException(StringTable.GetString87() + SqlSentence);
            }
        }

        /// <summary>
        /// If GetString88 is found at positions 1 to 19 of the lowercased text, the part after that
        /// position plus nine is kept behind the GetString89 prefix. For example, a match at 7
        /// keeps the text from index 16 on. Otherwise the first six characters of the left-trimmed
        /// text are dropped and GetString90 is put in front. The result is then placed into the
        /// GetString91 format. A sentence too short for the Substring call throws, and only the
        /// message is carried on.
        /// </summary>
        public static string BuildCount(string SQLSentence)
        {
            try
            {
                string SQLCount = SQLSentence;
                int PosDistinct = SQLSentence.ToLower().IndexOf(StringTable.GetString88());
                if (PosDistinct > 0 && PosDistinct < 20)
                {
                    SQLCount = StringTable.GetString89() + SQLSentence.Substring(PosDistinct + 9);
                }
                else
                {
                    SQLCount = StringTable.GetString90() + SQLSentence.TrimStart().Substring(6);
                }
                SQLCount = string.Format(StringTable.GetString91(), SQLCount);
                return SQLCount;
            }
            catch (Exception ex)
            {
                throw new InvalidOperationException(StringTable.GetString92() + ex.Message);
            }
        }

        /// <summary>
        /// Rebuilds the ordering clause from a comma list and attaches it to aSql. Each item loses
        /// a trailing GetString95 or GetString97 and is then formatted with the matching direction
        /// text. NewOrderBy is not reset between items, so an item with no suffix takes the
        /// direction of the last item that had one.
        /// </summary>
        public static string addOrderBy(string aSql,string OrderBy)
        {
            if (OrderBy.IndexOf(StringTable.GetString93(), 0, StringComparison.CurrentCultureIgnoreCase) > -1)
            {
                OrderBy = Util.ReplaceStr(OrderBy,StringTable.GetString94(),StringTable.GetString10());
            }
            string NewOrderBy = StringTable.GetString10();
            string[] aux = OrderBy.Split(',');
            int i;
            StringBuilder sb = new StringBuilder();

            //determina si es ascendente o desencendente
            for (i = 0; i <= aux.Length - 1; i++)
            {
                // When a suffix matches, the item is lowercased as a side effect of SafeReplace.
                // Items with no suffix keep their case.
                if (aux[i].ToLower().EndsWith(StringTable.GetString95()))
                {
                    NewOrderBy = StringTable.GetString96();
                    aux[i] = Util.SafeReplace(aux[i].ToLower(), StringTable.GetString95(), StringTable.GetString10(), true);
                }
                else if (aux[i].ToLower().EndsWith(StringTable.GetString97()))
                {
                    aux[i] = Util.SafeReplace(aux[i].ToLower(), StringTable.GetString97(), StringTable.GetString10(), true);
                    NewOrderBy = StringTable.GetString98();
                }

                // An item containing GetString49 is split on '.' and only its first two parts go
                // into the GetString99 format. Items without it use GetString100.
                if (aux[i].IndexOf(StringTable.GetString49()) > -1)
                {
                    string[] aux2 = aux[i].Split('.');
                    sb.Append(string.Format(StringTable.GetString99(), aux2[0].Trim(), aux2[1].Trim(),NewOrderBy));
                }
                else
                {
                    sb.Append(string.Format(StringTable.GetString100(), aux[i].Trim(), NewOrderBy));
                }
            }

            //retira el viejo Order BY
            int OrderByPos;
            // The last GetString85 is cut off only when it lies after the last GetString101. Text
            // where GetString101 follows that keyword keeps its existing clause, and the new
            // clause is added after it. The output is the GetString102 format applied to the SQL
            // and the joined items, with trailing commas and spaces trimmed.
            OrderByPos = aSql.ToLower().LastIndexOf(StringTable.GetString85());
            if (OrderByPos > 0)
            {
                if (aSql.ToLower().LastIndexOf(StringTable.GetString101()) < OrderByPos)
                {
                    aSql = aSql.Substring(0, OrderByPos);
                }
            }
            return string.Format(StringTable.GetString102(), aSql, sb.ToString().TrimEnd(',', ' '));
        }

        /// <summary>
        /// Joins two ordering clauses into one. Each non-blank input is lowercased completely and
        /// has every GetString85 replaced by GetString0. Two blank inputs give GetString10, one
        /// blank input returns the other cleaned, and two non-blank inputs go through the
        /// GetString103 format. Any failure reports both inputs in the message.
        /// </summary>
        public static string appendOrderBy(string OrderBy1, string OrderBy2)
        {
            try
            {
                string OrderBy = StringTable.GetString10();
                if (Util.IsBlank(OrderBy1))
                {
                    if (Util.IsBlank(OrderBy2))
                    {
                        return StringTable.GetString10();
                    }
                    else
                    {
                        OrderBy =OrderBy2.ToLower().Replace(StringTable.GetString85(), StringTable.GetString0());
                        return OrderBy;
                    }
                }
                else
                {
                    if (Util.IsBlank(OrderBy2))
                    {
                        OrderBy =OrderBy1.ToLower().Replace(StringTable.GetString85(), StringTable.GetString0());
                        return OrderBy;
                    }
                    else
                    {
                        OrderBy = string.Format(StringTable.GetString103(), OrderBy1.ToLower().Replace(StringTable.GetString85(), StringTable.GetString0()), OrderBy2.ToLower().Replace(StringTable.GetString85(), StringTable.GetString0()));
                        return OrderBy;
                    }
                }
            }
            catch (Exception)
            {
                throw new InvalidOperationException(string.Format(StringTable.GetString104(), OrderBy1, OrderBy2));
            }
        }

        /// <summary>
        /// Calls the single-argument overload, so SQLSentence is truncated in place, and the
        /// split-off clause is lowercased, stripped of GetString85 and split on commas. An item
        /// holding GetString49 after its first character has everything before it replaced by
        /// aTableName, keeping GetString49 and the rest. Any other item gets aTableName,
        /// GetString49 and the trimmed item. Items are joined with GetString14 and prefixed with
        /// GetString105.
        /// </summary>
        public static string ProcessOrderBy(ref string SQLSentence, string aTableName)
        {
            string[] OrderBy = ProcessOrderBy(ref SQLSentence).ToLower().Replace(StringTable.GetString85(), StringTable.GetString10()).Split(',');
            int i;
            StringBuilder OrderByNuevo = new StringBuilder();
            for (i = 0; i <= OrderBy.GetUpperBound(0); i++)
            {
                if ((OrderBy[i].IndexOf(StringTable.GetString49()) > 0))
                {
                    OrderBy[i] = aTableName + OrderBy[i].Remove(0, OrderBy[i].IndexOf(StringTable.GetString49())).Trim();
                }
                else
                {
                    OrderBy[i] = aTableName + StringTable.GetString49() + OrderBy[i].Trim();
                }
                OrderByNuevo.Append((OrderByNuevo.Length > 0 ? StringTable.GetString14() : StringTable.GetString10()) + OrderBy[i]);
            }
            return StringTable.GetString105() + OrderByNuevo.ToString();
        }

        /// <summary>
        /// Treats aString as a comma list of excluded names. A blank list returns true. The first
        /// trimmed entry that exactly and case-sensitively equals aUser or aGroup returns false.
        /// For example, "a, b" with user "b" gives false, and with user "B" gives true.
        /// </summary>
        public static bool Permissions(string aString, string aUser, string aGroup)
        {
            if (Util.IsBlank(aString)) { return true; }
            string[] permissions = aString.Split(',');
            for (int i = 0; i <= permissions.GetUpperBound(0); i++)
            {
                if (permissions[i].Trim() == aUser || permissions[i].Trim() == aGroup)
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Finds the first GetString106 in the lowercased text and takes the text starting four
        /// characters past the match start. That text is trimmed and cut at the first space or
        /// comma, so "x,y" after the keyword yields "x". If the keyword is missing, GetString10 is
        /// returned; errors rethrow with the message only.
        /// </summary>
        public static string GetFrom(string aSql)
        {
            try
            {
                int pos;
                char[] delimiterChars = { ' ', ',' };
                pos = aSql.ToLower().IndexOf(StringTable.GetString106());
                if (pos >= 0)
                {
                    return aSql.Substring(pos + 4).Trim().Split(delimiterChars)[0];
                }
                else return StringTable.GetString10();
            }
            catch (Exception ex)
            {
                throw new InvalidOperationException(StringTable.GetString107() + ex.Message);
            }
        }

        /// <summary>
        /// Returns the prefix, up to and including GetString49, of the first select-list item whose
        /// last space-separated word contains FieldName case-insensitively. The text is first cut
        /// at GetString109, the GetString108 pattern is replaced, and the list is taken from seven
        /// characters past GetString111 up to GetString106 when GetString110 is present. The match
        /// is on containment, so FieldName "id" also matches a last word "userid". Every failure
        /// returns GetString10.
        /// </summary>
        public static string GetAlias(string SqlSentence, string FieldName)
        {
            string[] Fields = null;
            Regex SomethingNuevo = new Regex(StringTable.GetString108(), RegexOptions.IgnoreCase | RegexOptions.Multiline);
            try
            {
                if (SqlSentence.ToUpper().Contains(StringTable.GetString109()))
                {
                    SqlSentence = SqlSentence.Substring(0, SqlSentence.ToUpper().IndexOf(StringTable.GetString109()));
                }

                if (SomethingNuevo.Match(SqlSentence).Success)
                {
                    SqlSentence = SomethingNuevo.Replace(SqlSentence, StringTable.GetString0());
                }

                if (SqlSentence.ToUpper().Contains(StringTable.GetString110()))
                {
                    Fields = SqlSentence.Substring(SqlSentence.ToLower().IndexOf(StringTable.GetString111()) + 7).Substring(0, SqlSentence.Substring(SqlSentence.ToLower().IndexOf(StringTable.GetString111()) + 7).ToLower().IndexOf(StringTable.GetString106())).Split(',');
                }
                else
                {
                    Fields = SqlSentence.Substring(SqlSentence.ToLower().IndexOf(StringTable.GetString111()) + 7).Split(',');
                }

                foreach (string TableField in Fields)
                {
                    string[] aCampos = TableField.Trim().Split(' ');
                    if (aCampos[aCampos.GetUpperBound(0)].ToLower().Contains(FieldName.ToLower()) && TableField.Contains(StringTable.GetString49()))
                    {
                        return TableField.Substring(0, TableField.IndexOf(StringTable.GetString49()) + 1).Trim();
                    }
                }
                return StringTable.GetString10();
            }
            catch (Exception)
            {
                return StringTable.GetString10();
            }
        }

        /// <summary>
        /// A null list returns null. Each parameter is copied through ICloneable, so a provider
        /// type that does not implement it throws InvalidCastException. The copies can be attached
        /// to another command; SqlParameter, for example, refuses to join a second command's
        /// collection while it still belongs to one.
        /// </summary>
        public static List<DbParameter> cloneSQLParams(List<DbParameter> originalParams)
        {
            if (originalParams == null)
                { return null; }

            List<DbParameter> clonedParams = new List<DbParameter>();
            foreach (DbParameter innerParam in originalParams)
            {
                clonedParams.Add((DbParameter)((ICloneable)innerParam).Clone());
            }

            return clonedParams;
        }

        /// <summary>
        /// Adds aWhere as an extra condition to aSql. A blank aWhere returns aSql, and a blank aSql
        /// returns aWhere. If aWhere already appears in aSql without a word character or dot
        /// directly before or after it, aSql is returned unchanged, so repeating a call does not
        /// add the condition twice.
        /// </summary>
        public static string AddWhere(string aSql, string aWhere, bool aAnd = true)
        {
            if (Util.IsBlank(aWhere))
            {
                return aSql;
            }
            if (Util.IsBlank(aSql))
            {
                return aWhere;
            }

            if (Regex.IsMatch(aSql, @"(?<![\w.])" + Regex.Escape(aWhere) + @"(?![\w.])"))
            {
                return aSql;
            }

            ArrayList SubQueries = new ArrayList();

            WhereAnalisis w = new WhereAnalisis(aSql);

            // Each subquery found is masked in the outer text before appending. Only its first
            // occurrence is replaced, with GetString112 followed by its index padded to three
            // digits, for example 000 and then 001 for a second one. WhereAppend therefore never
            // sees keywords that belong to a subquery.
            while (w.IsSubWhere())
            {
                String aSubWhere = w.SubQuery();
                SubQueries.Add(aSubWhere);
                Regex r = new Regex(Regex.Escape(aSubWhere));
                w.Where = r.Replace(w.Where, StringTable.GetString112() + Convert.ToString(SubQueries.Count - 1).PadLeft(3, '0'), 1);
            }

            string sRes = WhereAppend(w.Where, aWhere, aAnd);

            // Placeholders are restored in index order, each replacing every occurrence of its
            // marker with the original subquery text.
            for (int i = 0; i <= SubQueries.Count - 1; i++) { sRes = sRes.Replace(StringTable.GetString112() + Convert.ToString(i).PadLeft(3, '0'), SubQueries[i].ToString()); }

            return sRes;
        }

        /// <summary>
        /// Inserts aWhere into a single-level statement and returns the new text. Newlines become
        /// GetString0 before any search, so the returned text has them replaced as well. Every
        /// failure returns GetString10 rather than throwing, so callers receive that text on error.
        /// </summary>
        private static string WhereAppend(string aSql, string aWhere, bool aAnd = true)
        {
            int pos;
            String aux = StringTable.GetString10();
            Regex R1 = new Regex(StringTable.GetString113(), RegexOptions.IgnoreCase | RegexOptions.Multiline);
            Regex R2 = new Regex(StringTable.GetString114(), RegexOptions.IgnoreCase | RegexOptions.Multiline);
            string s;
            try
            {
                if (Util.IsBlank(aWhere)) { return aSql; }

                aSql = aSql.Trim().Replace(Environment.NewLine, StringTable.GetString0());
                aWhere = aWhere.Trim();

                // When R1 matches or R2 does not, the condition becomes a connector chosen by
                // aAnd, then aWhere minus its first five characters if it starts with
                // GetString117, then a closing GetString101. Otherwise aWhere is used as is when
                // it starts with GetString117, and gets GetString118 in front when it does not.
                if (R1.Match(aSql).Success || !R2.Match(aSql).Success)
                {
                    if (aAnd)
                    {
                        aux = StringTable.GetString115();
                    }
                    else
                    {
                        aux = StringTable.GetString116();
                    }
                    if (aWhere.ToLower().StartsWith(StringTable.GetString117()))
                    {
                        aux = aux + aWhere.Substring(5).Trim();
                    }
                    else
                    {
                        aux = aux + aWhere;
                    }
                    aux = aux + StringTable.GetString101();
                }
                else
                {
                    if (aWhere.ToLower().StartsWith(StringTable.GetString117()))
                    {
                        aux = aWhere;
                    }
                    else
                    {
                        aux = StringTable.GetString118() + aWhere;
                    }
                }

                String aSqlLower = aSql.ToLower();

                // The insertion point is the first GetString119. If that is missing it is the
                // first GetString120, and failing both it is the last GetString85.
                pos = aSqlLower.IndexOf(StringTable.GetString119());
                if (pos < 0)
                {
                    pos = aSqlLower.IndexOf(StringTable.GetString120());
                }
                if (pos < 0)
                {
                    pos = aSqlLower.LastIndexOf(StringTable.GetString85());

                    // A last GetString85 lying strictly inside a GetString121 match is not used.
                    // pos becomes -1 and the condition is appended at the end instead.
                    Regex EsString = new Regex(StringTable.GetString121());
                    foreach (Match cMatch in EsString.Matches(aSql.ToLower()))
                    {
                        if (cMatch.Index < pos && cMatch.Index + cMatch.Length > pos)
                        {
                            pos = -1;
                            break;
                        }
                    }
                }
                // With an insertion point and an R1 match, the text between the end of the R1
                // match and the insertion point is wrapped in GetString122 and GetString123 before
                // aux. Without an R1 match, aux is placed at that point between GetString0
                // separators.
                if (pos > 0)
                {
                    if (!R1.Match(aSql).Success)
                    {
                        return aSql.Substring(0, pos) + StringTable.GetString0() + aux + StringTable.GetString0() + aSql.Substring(pos);
                    }
                    else
                    {
                        return aSql.Substring(0, R1.Match(aSql).Index + R1.Match(aSql).Length) + StringTable.GetString122() + aSql.Substring(R1.Match(aSql).Index + R1.Match(aSql).Length, pos - (R1.Match(aSql).Index + R1.Match(aSql).Length)) + StringTable.GetString123() + aux + StringTable.GetString123() + aSql.Substring(pos);
                    }
                }
                else
                {
                    // With no insertion point, aux goes at the end. If R1 matched and text follows
                    // it, that trailing text is wrapped first, the same way as above.
                    if (!R1.Match(aSql).Success)
                    {
                        return aSql + StringTable.GetString0() + aux;
                    }
                    else
                    {
                        s = aSql.Substring(R1.Match(aSql).Index + R1.Match(aSql).Length);
                        if (s.Trim() != StringTable.GetString10())
                        {
                            return aSql.Substring(0, R1.Match(aSql).Index + R1.Match(aSql).Length) + StringTable.GetString122() + s + StringTable.GetString123() + aux + StringTable.GetString123();
                        }
                        else
                        {
                            return aSql + StringTable.GetString0() + aux;
                        }
                    }
                }
            }
            catch (Exception)
            {
                return StringTable.GetString10();
            }

        }

        /// <summary>
        /// Formats a value by its own runtime type through the Type and TypeCode overloads. aValue
        /// must not be null, because GetType is called before any blank check.
        /// </summary>
        public static string FormatField(object aValue, byte aDBType = 0, bool aEscapeQuotes = true, bool Nvarchar = true)
        {
            return FormatField(aValue.GetType(), aValue, aDBType, aEscapeQuotes, Nvarchar, StringTable.GetString10()).ToString();
        }

        /// <summary>
        /// Type.GetTypeCode maps an enum to its underlying integer code and a nullable type to
        /// TypeCode.Object. A nullable number is therefore formatted by the quoted text branch of
        /// the core overload.
        /// </summary>
        public static string FormatField(Type aType, object aValue, byte aDBType = 0, bool aEscapeQuotes = true, bool Nvarchar = true, string controlType = "")
        {
            return FormatField(Type.GetTypeCode(aType), aValue, aDBType, aEscapeQuotes, Nvarchar, controlType).ToString();
        }

        /// <summary>
        /// Maps SqlDbType to a TypeCode and always passes aDBType 0, so dates use the first date
        /// format. Binary, image, uniqueidentifier and unlisted types go to String; the core
        /// overload then turns a byte[] into its hex form. Float and Real both go to Single.
        /// </summary>
        public static string FormatField(SqlDbType aSQLDbType, object aValue, bool aEscapeQuotes = true, bool Nvarchar = true, string controlType = "")
        {
            TypeCode SystemType;
            switch (aSQLDbType)
            {
                case SqlDbType.Char:
                case SqlDbType.NChar:
                case SqlDbType.NVarChar:
                case SqlDbType.VarChar:
                    SystemType = TypeCode.String;
                    break;
                case SqlDbType.Binary:
                case SqlDbType.Image:
                case SqlDbType.VarBinary:
                    SystemType = TypeCode.String;
                    break;
                case SqlDbType.BigInt:
                    SystemType = TypeCode.Int64;
                    break;
                case SqlDbType.Bit:
                    SystemType = TypeCode.Boolean;
                    break;
                case SqlDbType.DateTime:
                case SqlDbType.Timestamp:
                case SqlDbType.Time:
                case SqlDbType.DateTime2:
                    SystemType = TypeCode.DateTime;
                    break;
                case SqlDbType.Money:
                    SystemType = TypeCode.Decimal;
                    break;
                case SqlDbType.Float:
                case SqlDbType.Real:
                    SystemType = TypeCode.Single;
                    break;
                case SqlDbType.Int:
                    SystemType = TypeCode.Int32;
                    break;
                case SqlDbType.NText:
                case SqlDbType.Text:
                    SystemType = TypeCode.String;
                    break;
                case SqlDbType.SmallInt:
                    SystemType = TypeCode.Int16;
                    break;
                case SqlDbType.TinyInt:
                    SystemType = TypeCode.Byte;
                    break;
                case SqlDbType.UniqueIdentifier:
                    SystemType = TypeCode.String;
                    break;
                default:
                    SystemType = TypeCode.String;
                    break;
            }
            return FormatField(SystemType, aValue, 0, aEscapeQuotes, Nvarchar, controlType).ToString();
        }

        /// <summary>
        /// Maps DbType to a TypeCode with aDBType 0, the same way as the SqlDbType overload. Double
        /// goes to Single, and every unlisted type, such as Guid or String, goes to String.
        /// </summary>
        public static string FormatField(DbType aDbType, object aValue, bool aEscapeQuotes = true, bool Nvarchar = true, string controlType = "")
        {
            TypeCode SystemType;
            switch (aDbType)
            {
                case DbType.Double:
                case DbType.Single:
                    SystemType = TypeCode.Single;
                    break;
                case DbType.Decimal:
                    SystemType = TypeCode.Decimal;
                    break;
                case DbType.DateTime:
                case DbType.DateTime2:
                case DbType.DateTimeOffset:
                case DbType.Date:
                case DbType.Time:
                    SystemType = TypeCode.DateTime;
                    break;
                case DbType.Boolean:
                    SystemType = TypeCode.Boolean;
                    break;
                case DbType.Int64:
                    SystemType = TypeCode.Int64;
                    break;
                case DbType.Int32:
                    SystemType = TypeCode.Int32;
                    break;
                case DbType.Int16:
                    SystemType = TypeCode.Int16;
                    break;
                case DbType.Byte:
                    SystemType = TypeCode.Byte;
                    break;
                case DbType.AnsiString:
                case DbType.AnsiStringFixedLength:
                    SystemType = TypeCode.String;
                    break;
                default:
                    SystemType = TypeCode.String;
                    break;
            }
            return FormatField(SystemType, aValue, 0, aEscapeQuotes, Nvarchar,controlType).ToString();
        }

        /// <summary>
        /// DBNull or a blank value returns GetString34 before the type is looked at. aDBType
        /// matters only for dates: 0 wraps the GetString42 form in GetString5, and 1 or 2 wrap the
        /// GetString125 form in GetString124. Any other aDBType leaves the switch and returns the
        /// plain ToString text unquoted.
        /// </summary>
        public static string FormatField(TypeCode aTypeCode, object aValue, byte aDBType = 0, bool aEscapeQuotes = true, bool Nvarchar = true, string controlType = "")
        {

            if (Convert.IsDBNull(aValue) || Util.IsBlank(aValue))
            {
                return StringTable.GetString34();
            }

            switch (aTypeCode)
            {
                case TypeCode.DateTime:
                    switch (aDBType)
                    {
                        case 0:
                            DateTime aDate = Convert.ToDateTime(aValue);
                            return StringTable.GetString5() + aDate.ToString(StringTable.GetString42()) + StringTable.GetString5();
                        case 1:
                        case 2:
                            aDate = Convert.ToDateTime(aValue);
                            return StringTable.GetString124() + aDate.ToString(StringTable.GetString125()) + StringTable.GetString124();
                    }
                    break;
                case TypeCode.Object:
                case TypeCode.Char:
                case TypeCode.String:
                    // A value whose type name matches GetString126 is cast to byte[]. It is
                    // written as GetString127 followed by BitConverter.ToString output, for
                    // example "01-AB" for bytes 0x01 and 0xAB, with GetString128 removed.
                    if (aValue.GetType().ToString().ToLower() == StringTable.GetString126())
                    {
                        return StringTable.GetString127() + BitConverter.ToString((byte[])aValue).Replace(StringTable.GetString128(), StringTable.GetString10());
                    }
                    DateTime result;
                    // Text that parses as a date is reformatted with GetString129 only when
                    // controlType equals GetString40. Other date-like text is quoted exactly as
                    // given.
                    if (System.DateTime.TryParse(aValue.ToString(), out result))
                    {
                        if (!Util.IsBlank(controlType) && controlType.ToLower() == StringTable.GetString40())
                        {
                            aValue = Convert.ToDateTime(aValue).ToString(StringTable.GetString129());
                        }
                    }

                    // Nvarchar adds the GetString130 prefix before the opening GetString5.
                    // aEscapeQuotes decides whether each GetString5 inside the text becomes
                    // GetString46.
                    if (aEscapeQuotes)
                    {
                        string value = aValue.ToString();
                        return (Nvarchar ? StringTable.GetString130() : StringTable.GetString10()) + StringTable.GetString5() + value.Replace(StringTable.GetString5(), StringTable.GetString46()) + StringTable.GetString5();
                    }
                    else
                    {
                        return (Nvarchar ? StringTable.GetString130() : StringTable.GetString10()) + StringTable.GetString5() + aValue.ToString() + StringTable.GetString5();
                    }
                case TypeCode.Single:
                case TypeCode.Double:
                case TypeCode.Decimal:
                    // Floating-point and decimal values use the current culture's ToString, so the
                    // GetString14 to GetString49 swap is what keeps the output independent of that
                    // culture's separator.
                    return aValue.ToString().Replace(StringTable.GetString14(), StringTable.GetString49());
                case TypeCode.SByte:
                case TypeCode.Byte:
                case TypeCode.Int16:
                case TypeCode.UInt16:
                case TypeCode.Int32:
                case TypeCode.UInt32:
                case TypeCode.Int64:
                case TypeCode.UInt64:
                    // Integer text gets the same swap and then has every GetString49 removed.
                    // Integer output therefore never contains GetString49.
                    return aValue.ToString().Replace(StringTable.GetString14(), StringTable.GetString49()).Replace(StringTable.GetString49(), StringTable.GetString10());
                case TypeCode.Boolean:
                    if (Util.ConvertToBoolean(aValue))
                    {
                        return StringTable.GetString131();
                    }
                    else
                    {
                        return StringTable.GetString132();
                    }
                default:
                    return aValue.ToString();
            }
            return aValue.ToString();
        }

        /// <summary>
        /// A reduced version of the core FormatField. Text is quoted with GetString5 without
        /// escaping, there is no byte[] or date handling, and DateTime and Boolean values fall to
        /// the default branch and return their plain ToString text.
        /// </summary>
        public static string FormatFieldCrystal(TypeCode aTypeCode, object aValue)
        {

            if (Convert.IsDBNull(aValue) || Util.IsBlank(aValue))
            {
                return StringTable.GetString34();
            }

            switch (aTypeCode)
            {
                case TypeCode.Object:
                case TypeCode.Char:
                case TypeCode.String:
                    return StringTable.GetString5() + aValue.ToString() + StringTable.GetString5();
                case TypeCode.Single:
                case TypeCode.Double:
                case TypeCode.Decimal:
                    return aValue.ToString().Replace(StringTable.GetString14(), StringTable.GetString49());
                case TypeCode.SByte:
                case TypeCode.Byte:
                case TypeCode.Int16:
                case TypeCode.UInt16:
                case TypeCode.Int32:
                case TypeCode.UInt32:
                case TypeCode.Int64:
                case TypeCode.UInt64:
                    return aValue.ToString().Replace(StringTable.GetString14(), StringTable.GetString49()).Replace(StringTable.GetString49(), StringTable.GetString10());
                default:
                    return aValue.ToString();
            }
        }
        #endregion

        #region Clase WhereAnalisis

        /// <summary>
        /// Holds the text being scanned for nested subqueries. AddWhere and AddTableToWhere replace
        /// Where after each SubQuery call, so the next IsSubWhere and SubQuery calls see the text
        /// with earlier subqueries already masked.
        /// </summary>
        public class WhereAnalisis
        {
            private string _where;
            public WhereAnalisis(string aWhere)
            {
                this._where = aWhere;
            }

            public string Where
            {
                get { return this._where; }
                set { this._where = value; }
            }

            /// <summary>
            /// Returns false when the text is no longer than GetString233. Otherwise it searches
            /// the uppercased text starting at an offset equal to GetString233's length, so an
            /// occurrence at the very start is never counted. That lets a whole statement that
            /// begins with the keyword be scanned for inner ones only.
            /// </summary>
            public bool IsSubWhere()
            {
                try
                {
                    if (this._where.Length <= StringTable.GetString233().Length)
                    {
                        return false;
                    }
                    if (this._where.ToUpper().IndexOf(StringTable.GetString233(), StringTable.GetString233().Length) >= 0)
                    {
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                }
                catch (Exception ex)
                {
                    throw new InvalidOperationException(StringTable.GetString234() + ex.Message, ex);
                }
            }

            /// <summary>
            /// Uses the same search as IsSubWhere for the start j, then scans forward with depth 1,
            /// counting GetString155 up and GetString101 down. It stops at a GetString101 seen
            /// while the depth is 1. For example, with j = 10, GetString155 at 15, GetString101 at
            /// 20 and GetString101 at 30, the depth goes 2 and back to 1, and Substring(10, 20) is
            /// returned.
            /// </summary>
            public string SubQuery()
            {
                try
                {
                    int i, j;
                    int h = 0;

                    j = this._where.ToUpper().IndexOf(StringTable.GetString233(), StringTable.GetString233().Length);
                    if (j < 0)
                    {
                        return StringTable.GetString10();
                    }

                    //Lo siguiente resuelve el subquery verificando un principio y
                    //continúa buscando el fin del subquery verificando si tiene subqueries
                    int NivelParentesis = 1;//Está dentro del parentesis
                    for (i = j; i <= this._where.Length - 1; i++)
                    {
                        // Each character is compared with the table string, so only a
                        // one-character GetString101 or GetString155 can ever match.
                        if (this._where[i].ToString() == StringTable.GetString101())
                        {
                            if (NivelParentesis == 1)
                            {
                                h = i;
                                break;
                            }
                            NivelParentesis--; // se sale de un parentesis. El Nivel de profundidad del parentesis disminuye en uno
                        }
                        if (this._where[i].ToString() == StringTable.GetString155())
                        {
                            NivelParentesis++; // entra en un subparentesis
                        }
                    }

                    // j is always at least GetString233's length, so h stays 0 only when no
                    // closing match was found. In that case the subquery runs to the end of the
                    // text.
                    if (h == 0)
                    {
                        h = this._where.Length;
                    }

                    return this._where.Substring(j, h - j);
                }
                catch (Exception ex)
                {
                    throw new InvalidOperationException(StringTable.GetString235() + ex.Message, ex);
                }

            }

            /// <summary>
            /// Returns the text from the first GetString236 in the uppercased input to the end, or
            /// GetString10 when it is absent. AddTableToWhere uses this to pick the part of a
            /// subquery to rewrite.
            /// </summary>
            public string WhereSimpleSQL(string aSql)
            {
                try
                {
                    int i = aSql.ToUpper().IndexOf(StringTable.GetString236());
                    if (i < 0)
                    {
                        return StringTable.GetString10();
                    }
                    return aSql.Substring(i);
                }
                catch (Exception ex)
                {
                    throw new InvalidOperationException(StringTable.GetString237() + ex.Message, ex);
                }
            }
        }

        #endregion

        #region Estructura de WhereStruct

        /// <summary>
        /// One parsed condition from WhereToStruct: the grouping text before the field, the field,
        /// the operator, the value, the grouping text after it, and the connector word that follows
        /// it. StructToWhere writes the items back in list order.
        /// </summary>
        [System.Serializable()]
        public class WhereStruct
        {
            public string Open;
            public string FieldName;
            public string Condition;
            public string Value;
            public string Close;
            public string NextOne;
        }


        #endregion

        #region WhereStruct

        /// <summary>
        /// The table name is taken with GetFrom from the same text. The text must contain its own
        /// GetString106 clause for a prefix to be found.
        /// </summary>
        public string AddTableToWhere(string aWhere, eWhereType aMode)
        {
            if (Util.IsBlank(aWhere))
            {
                return StringTable.GetString10();
            }

            return AddTableToWhere(aWhere, GetFrom(aWhere), aMode);
        }
        /// <summary>
        /// Each subquery is rewritten recursively before masking. Its GetString236 tail is replaced
        /// by AddTableToWhere applied to the subquery, which gets its table from the subquery's own
        /// GetString106 clause. The mask is GetString133 plus the unpadded index. The outer text is
        /// rewritten with aTable through AddTableToWhereSimple, and the subqueries are then put
        /// back.
        /// </summary>
        public string AddTableToWhere(string aWhere, string aTable, eWhereType aMode)
        {
            try
            {
                if (Util.IsBlank(aWhere))
                {
                    return StringTable.GetString10();
                }

                string aSQL = aWhere;

                List<string> SubQueries=new List<string>();

                WhereAnalisis w = new WhereAnalisis(aSQL);
                string aSubWhere;

                while (w.IsSubWhere())
                {
                    aSubWhere = w.SubQuery();
                    SubQueries.Add(aSubWhere.Replace(w.WhereSimpleSQL(aSubWhere), AddTableToWhere(aSubWhere, aMode)));
                    Regex R = new Regex(Regex.Escape(aSubWhere));
                    w.Where = R.Replace(w.Where, StringTable.GetString133() + Convert.ToString(SubQueries.Count - 1),1);
                }

              aSQL=AddTableToWhereSimple(w.Where, aTable, aMode);

             if (SubQueries!=null)
             {
              for (int i = 0; i< SubQueries.Count; i++)
              {
               aSQL = aSQL.Replace(StringTable.GetString133() + Convert.ToString(i), SubQueries[i]);
              }
             }

                return aSQL;
            }
            catch (Exception ex)
            {
                throw new InvalidOperationException(StringTable.GetString134() + ex.Message,ex);
            }
        }

        /// <summary>
        /// A blank table returns GetString10. Every GetString124 is turned into GetString5 before
        /// parsing. A field that already contains GetString49 is left alone. Otherwise Table mode
        /// writes the table, GetString49 and the field, and the other mode also wraps that in
        /// GetString9 and GetString11. The items are rebuilt through StructToWhere starting from
        /// GetString10.
        /// </summary>
        public string AddTableToWhereSimple(string aWhere, string aTable, eWhereType aMode)
        {
            String sTable;
            List<WhereStruct> aArray = new List<WhereStruct>();

            if (Util.IsBlank(aTable)) { return StringTable.GetString10(); }
            sTable = aTable;

            String sWhere = aWhere.Replace(StringTable.GetString124(), StringTable.GetString5());

            if (WhereToStruct(aArray, sWhere) > 0)
            {
                int i;
                for (i = 0; i <= aArray.Count - 1; i++)
                {
                    if (aArray[i].FieldName.IndexOf(StringTable.GetString49()) < 0)
                    {
                        if (aMode == eWhereType.Table)
                        {
                            aArray[i].FieldName = sTable + StringTable.GetString49() + aArray[i].FieldName;
                        }
                        else
                        {
                            aArray[i].FieldName = StringTable.GetString9() + sTable + StringTable.GetString49() + aArray[i].FieldName + StringTable.GetString11();
                        }
                    }
                }
                return StructToWhere(aArray, StringTable.GetString10());
            }
            else
            {
                return StringTable.GetString10();
            }
        }

        /// <summary>
        /// Copies aSql up to five characters past its GetString117, appending GetString135 first
        /// when that keyword is missing. Each item is added with its connector. When an item's
        /// Condition equals GetString136, Open and Close sit around the value after the operator;
        /// otherwise Open goes before the field and Close after the value. The last item's NextOne
        /// length is then cut off the end.
        /// </summary>
        public string StructToWhere(List<WhereStruct> aArray, string aSql)
        {
            int i;
            StringBuilder aWhere = new StringBuilder();
            String aAnd = StringTable.GetString10();
            try
            {
                if (aSql.ToLower().IndexOf(StringTable.GetString117()) < 0) { aSql = aSql + StringTable.GetString135(); }
                aWhere.Append(aSql.Substring(0, aSql.ToLower().IndexOf(StringTable.GetString117()) + 5));
                for (i = 0; i <= aArray.Count - 1; i++)
                {
                    if (aArray[i].Condition.ToLower() == StringTable.GetString136())
                    {
                        aWhere.Append(StringTable.GetString0() + aArray[i].FieldName + StringTable.GetString0() + aArray[i].Condition + StringTable.GetString0() +
                                      aArray[i].Open + aArray[i].Value + aArray[i].Close + StringTable.GetString0());
                    }
                    else
                    {
                        aWhere.Append(StringTable.GetString0() + aArray[i].Open);
                        aWhere.Append(aArray[i].FieldName + StringTable.GetString0() + aArray[i].Condition + StringTable.GetString0() + aArray[i].Value);
                        aWhere.Append(StringTable.GetString0() + aArray[i].Close);
                    }
                    aWhere.Append(StringTable.GetString0() + aArray[i].NextOne);
                    aAnd = aArray[i].NextOne;
                }

                if (aAnd == StringTable.GetString10())
                {
                    return aWhere.ToString().Trim();
                }
                else
                {
                    return aWhere.ToString().Substring(0, aWhere.ToString().Length - aAnd.Length).Trim();
                }

            }
            catch (Exception ex)
            {
                throw new InvalidOperationException(StringTable.GetString137(), ex);
            }
        }

        /// <summary>
        /// Splits a condition list into WhereStruct items and returns aArray.Count, which includes
        /// any items already in the list. Without GetString138 but with GetString139 present,
        /// nothing is added and 0 is returned. Otherwise the list is the whole text, or the text
        /// starting five characters past GetString138.
        /// </summary>
        public static int WhereToStruct(List<WhereStruct> aArray, string aWhere)
        {
            String sArrayCond;
            int iIniCond, i;
            WhereStruct aAux = new WhereStruct();

            iIniCond = aWhere.ToLower().IndexOf(StringTable.GetString138());
            if (iIniCond < 0)
            {
                if (aWhere.ToLower().IndexOf(StringTable.GetString139()) >= 0)
                {
                    return 0;
                }
                else
                {
                    sArrayCond = aWhere.Trim();
                }
            }
            else
            {
                sArrayCond = aWhere.Substring(iIniCond + 5).Trim();
            }

            // The four connector strings are each replaced with GetString13, and the result is
            // split on '|', giving one piece per condition.
            foreach (string sCondition in sArrayCond.Replace(StringTable.GetString140(), StringTable.GetString13()).
                                                     Replace(StringTable.GetString141(), StringTable.GetString13()).
                                                     Replace(StringTable.GetString142(), StringTable.GetString13()).
                                                     Replace(StringTable.GetString143(), StringTable.GetString13()).
                                                     Split('|'))
            {
                String aField, aValue;
                aField = StringTable.GetString10();
                aValue = StringTable.GetString10();

                aAux = new WhereStruct();
                // Operators are tried in a fixed order and the first one found wins. The first six
                // are searched case-sensitively and stored as found. The last three are searched
                // in lowercased text and stored as a different table string. A piece must contain
                // one of them: otherwise the field stays GetString10, and the Substring calls
                // below throw.
                i = sCondition.IndexOf(StringTable.GetString144());
                if (i >= 0)
                {
                    aAux.Condition = StringTable.GetString144();
                }

                else
                {
                    i = sCondition.IndexOf(StringTable.GetString145());
                    if (i >= 0)
                    {
                        aAux.Condition = StringTable.GetString145();
                    }
                    else
                    {
                        i = sCondition.IndexOf(StringTable.GetString146());
                        if (i >= 0)
                        {
                            aAux.Condition = StringTable.GetString146();
                        }
                        else
                        {
                            i = sCondition.IndexOf(StringTable.GetString2());
                            if (i >= 0)
                            {
                                aAux.Condition = StringTable.GetString2();
                            }
                            else
                            {
                                i = sCondition.IndexOf(StringTable.GetString147());
                                if (i >= 0)
                                {
                                    aAux.Condition = StringTable.GetString147();
                                }
                                else
                                {
                                    i = sCondition.IndexOf(StringTable.GetString148());
                                    if (i >= 0)
                                    {
                                        aAux.Condition = StringTable.GetString148();
                                    }
                                    else
                                    {
                                        i = sCondition.ToLower().IndexOf(StringTable.GetString149());
                                        if (i >= 0)
                                        {
                                            aAux.Condition = StringTable.GetString150();
                                        }
                                        else
                                        {
                                            i = sCondition.ToLower().IndexOf(StringTable.GetString151());
                                            if (i >= 0)
                                            {
                                                aAux.Condition = StringTable.GetString152();
                                            }
                                            else
                                            {
                                                i = sCondition.ToLower().IndexOf(StringTable.GetString153());
                                                if (i >= 0)
                                                {
                                                    aAux.Condition = StringTable.GetString154();
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }

                if (i >= 0)
                {
                    aField = sCondition.Substring(0, i);
                    aValue = sCondition.Substring(i + aAux.Condition.Length);
                }

                //Abre y Cierra
                i = 0;
                StringBuilder ab = new StringBuilder();
                // Leading GetString155 and GetString0 characters are skipped, and only the
                // GetString155 ones are kept in Open. The loop needs at least one other character
                // in the field, or Substring runs past the end.
                while (aField.Substring(i, 1) == StringTable.GetString155() || aField.Substring(i, 1) == StringTable.GetString0())
                {
                    if (aField.Substring(i, 1) == StringTable.GetString155()) { ab.Append(StringTable.GetString155()); }
                    i++;
                }

                aAux.Open = ab.ToString();
                aAux.FieldName = aField.Substring(i).Trim();

                i = aValue.Length - 1;
                StringBuilder cp = new StringBuilder();
                // Trailing GetString101 and GetString0 characters are collected into Close the
                // same way, scanning back from the last character of the value.
                while (aValue.Substring(i, 1) == StringTable.GetString101() || aValue.Substring(i, 1) == StringTable.GetString0())
                {
                    if (aValue.Substring(i, 1) == StringTable.GetString101()) { cp.Append(StringTable.GetString101()); }
                    i--;
                }

                aAux.Value = aValue.Substring(0, i + 1).Trim();
                aAux.Close = cp.ToString();

                // Any imbalance is moved back into the condition, so Open and Close end up the
                // same length. For example, Open of length 2 and Close of length 1 moves the first
                // Open character back onto the field and leaves Open with length 1.
                if (aAux.Open != null && aAux.Close != null)
                {
                    if (aAux.Open.Length > aAux.Close.Length)
                    {
                        aAux.FieldName = (aAux.Open.Substring(0, aAux.Open.Length - aAux.Close.Length) + aAux.FieldName).Trim();
                        aAux.Open = aAux.Open.Substring(0, aAux.Close.Length);
                    }
                    if (aAux.Open.Length < aAux.Close.Length)
                    {
                        aAux.Value = (aAux.Value + aAux.Close.Substring(0, aAux.Close.Length - aAux.Open.Length)).Trim();
                        aAux.Close = aAux.Close.Substring(0, aAux.Open.Length);
                    }
                }

                // The connector is found by locating this piece in the lowercased full list, using
                // its first occurrence, skipping GetString0 characters, and reading up to the next
                // GetString0. When the piece ends the list, NextOne stays null.
                i = sArrayCond.ToLower().IndexOf(sCondition.ToLower()) + sCondition.Length;
                if (i <= sArrayCond.Length - 1 && i >= 0)
                {
                    while (sArrayCond.Substring(i, 1) == StringTable.GetString0())
                    {
                        i++;
                    }

                    StringBuilder cq = new StringBuilder();
                    while (sArrayCond.Substring(i, 1) != StringTable.GetString0())
                    {
                        cq.Append(sArrayCond.Substring(i, 1));
                        i++;
                    }
                    aAux.NextOne = cq.ToString();
                }
                aArray.Add(aAux);
            }

            return aArray.Count;
        }

        #endregion

        #region Get_Table_Schema()

        /// <summary>
        /// Returns one FieldData per column, in column order, with the type's full name, for
        /// example "System.String", and MaxLength, which is -1 when the column is unlimited.
        /// </summary>
        public static List<FieldData> GetTableSchema(DataTable dt)
        {
            List<FieldData> fields = new List<FieldData>();
            foreach (DataColumn item in dt.Columns)
            {
                FieldData fd = new FieldData();
                fd.FieldName = item.ColumnName;
                fd.FieldType = item.DataType.ToString();
                fd.Length = item.MaxLength;
                fields.Add(fd);
            }
            return fields;
        }

        #endregion
    }
}
