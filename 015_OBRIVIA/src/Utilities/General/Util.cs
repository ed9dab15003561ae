/*
 * Collects static helpers used across the program. They write Windows Event Log entries filtered
 * by a shared log level, and fill {Name} or {Name|...FORMAT...} markers in text from a DataRow or
 * BaseCollection. They also convert between strings, booleans and typed values, copy directories,
 * run XSLT, load remote XML, rotate and shrink images, and export a DataSet to an .xlsx workbook.
 * LogError, LogWarning and LogInformation all go through LogEvent, which reads LogLevel on every
 * call. ParseString and ParseStringFromRow find markers and pass each one to FormatedReplace.
 * DataSetToExcel calls Worksheet_Style before writing cells, so that the style indices it assigns
 * exist.
 */
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using DocumentFormat.OpenXml;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Drawing.Imaging;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Security.Principal;
using System.Text.RegularExpressions;
using System.Text;
using System.Xml;
using System.Xml.XPath;
using System.Xml.Xsl;
using Font = DocumentFormat.OpenXml.Spreadsheet.Font;

namespace OBRIVIA.Utilities.General
{
    /// <summary>
    /// Has only static members, so the three public fields are process-wide state shared by every
    /// caller and thread.
    /// </summary>
    public class Util
    {
        /// <summary>
        /// LogEvent reads this on every call and compares it case-insensitively to off, debug,
        /// info, warning or error. Null behaves as debug, so every entry is written; any other text
        /// suppresses all logging.
        /// </summary>
        public static string LogLevel = null;
        public static bool SentinelEnabled = true;
        public static int SentinelLevel = 21;

        /// <summary>
        /// Search and replace a string
        /// </summary>
        /// <param name="input">The original string</param>
        /// <param name="find">The string to be replaced</param>
        /// <param name="replace">The new value of the replaced string</param>
        /// <param name="matchWholeWord">TRUE to match the whole word when searching the original string</param>
        /// <returns>Result of the replaced strings</returns>
        public static string SafeReplace(string input, string find, string replace, bool matchWholeWord)
        {
            // With matchWholeWord, find is wrapped in \b anchors, so "cat" matches in "a cat." but
            // not in "concat". find is used as a regex pattern in both modes, so characters such
            // as . or ( keep their regex meaning.
            string textToFind = matchWholeWord ? String.Format(@"\b{0}\b", find) : find;
            // Matching ignores case, and replace is a regex replacement string, so $-style group
            // references in it are expanded.
            return Regex.Replace(input, textToFind, replace, RegexOptions.IgnoreCase);
        }

        /// <summary>
        /// Create an Application Log Error entry in Windows.
        /// </summary>
        /// <param name="msg">The message to be logged.</param>
        /// <param name="source">The name of the Application that will create the log.</param>
        public static void LogError(string msg, string source)
        {
            // At LogLevel error, only entries sent through this wrapper are written.
            LogEvent(msg, EventLogEntryType.Error, source);
        }

        /// <summary>
        /// Create an Application Log Warning entry in Windows.
        /// </summary>
        /// <param name="msg">The message to be logged.</param>
        /// <param name="source">The name of the Application that will create the log.</param>
        public static void LogWarning(string msg, string source)
        {
            // Written at levels debug, info and warning; dropped at error and off.
            LogEvent(msg, EventLogEntryType.Warning, source);
        }

        /// <summary>
        /// Create an Application Log Information entry in Windows.
        /// </summary>
        /// <param name="msg">The message to be logged.</param>
        /// <param name="source">The name of the Application that will create the log.</param>
        public static void LogInformation(string msg, string source)
        {
            // Written only at levels debug and info.
            LogEvent(msg, EventLogEntryType.Information, source);
        }

        /// <summary>
        /// Create an Application Log entry in Windows App Events
        /// </summary>
        /// <param name="msg">Message to be logged.</param>
        /// <param name="type">Type of entry: Success, Information, FailureAudit, SuccessAudit, Warning or Error</param>
        /// <param name="source">The name of the Application that will create the log.</param>
        public static void LogEvent(string msg, EventLogEntryType type, string source)
        {
            bool CanLog = false;

            // A null level is read as debug, and other values are lowercased, so "Warning" and
            // "WARNING" select the same case.
            switch (LogLevel == null ? "debug" : LogLevel.ToLower())
            {
                case "off":
                    CanLog = false;
                    break;
                case "debug":
                    CanLog = true;
                    break;
                case "info":
                    // info passes Information, Warning and Error but no audit types; a
                    // SuccessAudit entry is dropped at this level.
                    CanLog = type == EventLogEntryType.Information || type == EventLogEntryType.Warning || type == EventLogEntryType.Error;
                    break;
                case "warning":
                    CanLog = type == EventLogEntryType.Warning || type == EventLogEntryType.Error;
                    break;
                case "error":
                    CanLog = type == EventLogEntryType.Error;
                    break;
                // An unrecognised level such as "verbose" turns logging off instead of falling
                // back to debug.
                default:
                    CanLog = false;
                    break;
            }

            if (CanLog == false)
            {
                return;
            }

            try
            {
                // The source is reduced to letters, digits and underscores, so "My App-1" becomes
                // "My_App_1". If sanitising throws, the fixed source name is used.
                try
                {
                    source = SanitizeString(source);
                }
                catch (Exception)
                {
                    source = "OBRIVIAObjectsUtil";
                }

                // Registering a source can fail for lack of rights. Any failure here, including in
                // SourceExists, is swallowed, and the fixed source name replaces the given one.
                if (!EventLog.SourceExists(source))
                {
                    EventLog.CreateEventSource(source, "Application");
                }
            }
            catch (Exception)
            {
                source = "OBRIVIAObjectsUtil";
            }

            // Messages over 31000 characters are cut to their first 31000 before writing. A null
            // msg throws here.
            if (msg.Length > 31000)
            {
                msg = msg.Substring(0, 31000);
            }

            try
            {
                // Write failures are swallowed, so a failed entry does not reach the caller.
                EventLog.WriteEntry(source, msg, type);
            }
            catch (Exception)
            {
                // Just go on
            }
        }

        /// <summary>
        /// Decomposes the text to Unicode form D, drops the combining marks that this splits off,
        /// turns every other non letter-or-digit into an underscore, then recomposes to form C.
        /// "Café Log" decomposes to C,a,f,e,acute,space,L,o,g and yields "Cafe_Log". A null text
        /// fails and comes back as InvalidOperationException.
        /// </summary>
        private static string SanitizeString(string text)
        {
            string strResult;
            try
            {
                var vChars = new StringBuilder();
                string stFormD = text.Normalize(System.Text.NormalizationForm.FormD);
                for (int i = 0; i < stFormD.Length; i++)
                {
                    char ch = stFormD[i];
                    if (CharUnicodeInfo.GetUnicodeCategory(ch) !=
                                    UnicodeCategory.NonSpacingMark)
                    {
                        if (System.Char.IsLetterOrDigit(ch))
                        {
                            vChars.Append(ch);
                        }
                        else
                        {
                            vChars.Append("_");
                        }
                    }
                }
                strResult = vChars.ToString().Normalize(System.Text.NormalizationForm.FormC);
            }
            catch (Exception error)
            {
                throw new InvalidOperationException("Problem with SanitizeString: " + error.Message, error);
            }
            return strResult;
        }

        /// <summary>
        /// Rotating offset that RandomNumber advances on every call. It runs 1 to 999 and then
        /// wraps to 0.
        /// </summary>
        static int randomOffset = 0;
        /// <summary>
        /// Random Number from 0 to 1000000000
        /// </summary>
        /// <returns></returns>
        public static int RandomNumber()
        {
            // Each call seeds a new Random and adds the offset, so results range from 0 to
            // 1000000998. For example, a draw of 999999999 with offset 999 returns 1000000998.
            Random random = new Random();
            randomOffset += 1;
            if (randomOffset == 1000)
            {
                randomOffset = 0;
            }
            return random.Next(0, 1000000000) + randomOffset;
        }

        /// <summary>
        /// Replaces each {Column} marker in str with that column's value from row, through
        /// FormatedReplace. Markers naming no column of the row's table stay in the text. DBNull
        /// values become an empty string through ToString.
        /// </summary>
        public static string ParseStringFromRow(string str, DataRow row)
        {
            // Each match runs from a { to the next }, so the inner text cannot contain a closing
            // brace.
            Regex regex = new Regex("{([^}]*)}");

            foreach (Match match in regex.Matches(str))
            {
                var val = match.Value.TrimStart('{').TrimEnd('}');
                // Only markers containing FORMAT are cut at the first pipe to get the column name.
                // Otherwise the whole inner text must equal the name.
                if (val.Contains("FORMAT"))
                {
                    val = val.Split('|')[0];
                }

                if (row.Table.Columns.Contains(val))
                {
                    // The full marker text is replaced everywhere in str at once, so a repeated
                    // identical marker is filled on its first match and later matches change
                    // nothing.
                    str = Util.FormatedReplace(str, match.Value, row[val].ToString());
                }
            }
            return str;
        }

        /// <summary>
        /// Does the same marker filling as ParseStringFromRow, with values from a BaseCollection
        /// keyed by name. When onlyIfNotBlank is true, markers whose value IsBlank stay in the
        /// string. When it is false, they are replaced, and null values give an empty string.
        /// </summary>
        public static string ParseString(string str, BaseCollection col, bool onlyIfNotBlank = false)
        {
            Regex regex = new Regex("{([^}]*)}");

            foreach (Match match in regex.Matches(str))
            {
                var val = match.Value.TrimStart('{').TrimEnd('}');
                if (val.Contains("FORMAT"))
                {
                    val = val.Split('|')[0];
                }
                // The key check comes first, so col[val] is read only for names present in the
                // collection.
                if (col.Keys.Contains(val) && (!Util.IsBlank(col[val]) || !onlyIfNotBlank))
                {
                    str = Util.FormatedReplace(str, match.Value, col[val]);
                }
            }
            return str;
        }

        /// <summary>
        /// oldValue is a case-insensitive regular expression, not literal text, so replacing "a.c"
        /// also changes "ABC".
        /// </summary>
        public static string ReplaceStr(string str, string oldValue, string newValue)
        {
            return Regex.Replace(str, oldValue, newValue, RegexOptions.IgnoreCase);
        }

        /// <summary>
        /// Applies the optional format named in marker to newValue, then replaces every occurrence
        /// of marker in str. Any exception while formatting is swallowed, and newValue goes in as
        /// it stood at that point. Only the final conversion below can throw to the caller.
        /// </summary>
        public static string FormatedReplace(string str, string marker, object newValue, Type type = null)
        {
            try
            {
                if (marker.Contains("FORMAT"))
                {
                    // Every } and ) is removed from the whole marker before the segment after the
                    // first pipe is taken, up to any second pipe. Neither character can therefore
                    // appear in a format argument.
                    var mFormat = marker.Replace("}", "").Replace(")", "").Split('|')[1];
                    string format = mFormat;
                    string text = "";
                    // Without an = the whole segment is the format name and the argument stays
                    // empty. With one, the name is the text before the first colon.
                    if (mFormat.Contains("="))
                    {
                        format = mFormat.Split(':')[0];
                        if (format.ToLower() == "case")
                        {
                            // For case, the argument is everything after the first =, trimmed, so
                            // it can hold colons and commas of its own.
                            text = mFormat.Substring(mFormat.IndexOf("=") + 1).Trim();
                        }
                        else
                        {
                            // Other formats take the text between the first and second colon. A
                            // segment round:2:= gives name round and argument 2.
                            text = mFormat.Split(':')[1];
                        }
                    }
                    // A name matching no case leaves newValue unchanged.
                    switch (format.ToLower())
                    {
                        case "date":
                            newValue = string.Format(newValue.ToString(), text);
                            break;
                        case "round":
                            // The argument is the number of decimals, and halves round away from
                            // zero: 1.25 with 1 gives 1.3, and 2.5 with 0 gives 3. A non-numeric
                            // value or argument throws and keeps the original value.
                            newValue = Math.Round(Convert.ToDouble(newValue), Convert.ToInt32(text), MidpointRounding.AwayFromZero);
                            break;
                        case "case":
                            bool found = false;
                            string cVal = text.Trim();
                            // The first and last characters are dropped as delimiters and the rest
                            // is split at commas into key:value pairs. For [a:1,b:2,else:0], "A"
                            // becomes "1", "c" falls to else and becomes "0", and with no else key
                            // an unmatched value stays. A pair without a colon throws, leaving the
                            // value unformatted.
                            cVal = cVal.Substring(1, cVal.Length - 2);
                            string[] sCases = cVal.Split(',');
                            BaseCollection dictCases = new BaseCollection();
                            for (int i = 0; i <= sCases.Length - 1; i++)
                            {
                                string key = sCases[i].Split(':')[0];
                                string value = sCases[i].Split(':')[1];
                                dictCases.Add(key, value);
                            }
                            for (int i = 0; i <= dictCases.Count - 1; i++)
                            {
                                if (dictCases.Keys.ToArray<string>()[i].ToLower() == newValue.ToString().ToLower())
                                {
                                    newValue = dictCases.Values.ToArray<Object>()[i];
                                    found = true;
                                }
                            }
                            // The else key is a fallback and is used only when no other key
                            // matched.
                            if (!found && (dictCases.Keys.Contains("else")))
                            {
                                newValue = dictCases["else"];
                            }
                            break;
                        // lower and upper change case. A numeric argument truncates, so
                        // "Barcelona" with 3 becomes "Bar" and shorter values stay whole. Any
                        // other argument leaves the value as it is.
                        case "text":
                            if ((text.ToLower() == "lower"))
                            {
                                newValue = newValue.ToString().ToLower();
                            }
                            else if ((text.ToLower() == "upper"))
                            {
                                newValue = newValue.ToString().ToUpper();
                            }
                            else if (int.TryParse(text, out var iResult))
                            {
                                if ((newValue.ToString().Length > Convert.ToInt32(text)))
                                {
                                    newValue = newValue.ToString().Substring(0, Convert.ToInt32(text));
                                }
                            }
                            break;
                        // Maps blank against non-blank using IsBlank. With No,Yes, a null or empty
                        // value becomes "No" and anything else "Yes". Without a comma, only blank
                        // values are replaced, by the whole argument.
                        case "bool":
                            if (IsBlank(newValue))
                            {
                                if (text.Contains(","))
                                {
                                    newValue = text.Split(',')[0];
                                }
                                else
                                {
                                    newValue = text;
                                }
                            }
                            else if (text.Contains(","))
                            {
                                newValue = text.Split(',')[1];
                            }
                            break;
                        // Maps truthiness through ConvertToBoolean. With Y,N, "1" or "true" gives
                        // "Y" and "0" or "false" gives "N". Without a comma, false values stay as
                        // they are. A value ConvertToBoolean cannot read throws and is left
                        // unchanged.
                        case "condbool":
                            if (ConvertToBoolean(newValue))
                            {
                                if (text.Contains(","))
                                {
                                    newValue = text.Split(',')[0];
                                }
                                else
                                {
                                    newValue = text;
                                }
                            }
                            else
                            {
                                if (text.Contains(","))
                                {
                                    newValue = text.Split(',')[1];
                                }
                            }
                            break;
                    }
                }
            }
            catch (Exception)
            {
            }

            // Without a type, the value's own ToString is inserted, and a null value simply
            // removes the marker.
            if (type == null)
            {
                if (newValue == null)
                {
                    return str.Replace(marker, "");
                }
                return str.Replace(marker, newValue.ToString());
            }
            // Double output uses the invariant culture, so 1.5 is written as "1.5" even where the
            // current culture writes "1,5". This runs outside the try, so a non-numeric value
            // throws to the caller.
            if (type == Type.GetType("System.Double"))
            {
                return str.Replace(marker, Convert.ToDouble(newValue).ToString(CultureInfo.InvariantCulture));
            }
            if (type == Type.GetType("System.DateTime"))
            {
                // The cast needs a boxed DateTime; any other value throws InvalidCastException to
                // the caller.
                return str.Replace(marker, ((DateTime)newValue).ToString(CultureInfo.InvariantCulture));
            }
            return str.Replace(marker, newValue.ToString());
        }

        public static BaseCollection KeyValuePairsToCollection(KeyValuePairs[] arr)
        {
            // Copies the pairs in array order. Repeated keys are passed straight to
            // BaseCollection.Add, unlike in the unique-key variant below.
            BaseCollection col = new BaseCollection();
            foreach (KeyValuePairs item in arr)
            {
                col.Add(item.Key, item.Value);
            }
            return col;
        }

        public static BaseCollection KeyValuePairsToUniqueKeyCollection(KeyValuePairs[] arr)
        {
            BaseCollection col = new BaseCollection();
            foreach (KeyValuePairs item in arr)
            {
                // The first occurrence wins: for (a,1),(a,2) the result holds a=1 and the second
                // pair is ignored.
                if (!col.ContainsKey(item.Key))
                {
                    col.Add(item.Key, item.Value);
                }
            }
            return col;
        }

        public static bool IsBlank(object aValue)
        {
            // Counts null, DBNull and any value whose ToString is empty. Whitespace such as " " is
            // not blank.
            return aValue == DBNull.Value || aValue is null || aValue.ToString() == "";
        }
        
        public static bool IsNull(object aValue)
        {
            return aValue == null;
        }

        /// <summary>
        /// Numeric text is tried as an integer first, so "0" gives false and "2" or "-1" gives
        /// true. Other values go to Convert.ToBoolean, which reads booleans and "true"/"false" text
        /// and throws for text such as "yes". A null value throws at ToString.
        /// </summary>
        public static bool ConvertToBoolean(object aValue)
        {
            if (!int.TryParse(aValue.ToString(), out int iValue))
            {
                return Convert.ToBoolean(aValue);
            }
            return Convert.ToBoolean(iValue);
        }

        /// <summary>
        /// Produces culture-independent text. A null value throws at GetType before any case is
        /// reached.
        /// </summary>
        public static string ObjectToStr(object aValue)
        {
            switch (Type.GetTypeCode(aValue.GetType()))
            {
                case TypeCode.Boolean:
                    return aValue.ToString();
                case TypeCode.String:
                    return aValue.ToString();
                case TypeCode.Char:
                    return Convert.ToString(aValue);
                case TypeCode.DateTime:
                    // Dates always use the fixed yyyy-MM-dd HH:mm:ss pattern, whatever the current
                    // culture.
                    return Convert.ToDateTime(aValue).ToString("yyyy-MM-dd HH:mm:ss");
                case TypeCode.DBNull:
                case TypeCode.Empty:
                    return "";
                case TypeCode.Double:
                case TypeCode.Decimal:
                case TypeCode.Single:
                    // Swaps the decimal comma for a dot, so 3.5 printed as "3,5" under a
                    // comma-decimal culture is returned as "3.5".
                    return aValue.ToString().Replace(",", ".");
                case TypeCode.Byte:
                case TypeCode.SByte:
                case TypeCode.Int16:
                case TypeCode.UInt16:
                case TypeCode.Int32:
                case TypeCode.UInt32:
                case TypeCode.Int64:
                case TypeCode.UInt64:
                    return aValue.ToString();
                default:
                    return aValue.ToString();
            }
        }

        // Convert string type + value into object
        public static object StrToObject(string atype, string aValue)
        {
            // Only the text after the last dot is kept and prefixed with "System.", so "Int32",
            // "System.Int32" and "X.Int32" all resolve to System.Int32. An unknown name such as
            // "Money" gives a null type, which has TypeCode.Empty, so the result is null.
            string[] tempAssemblyByTypeObject = atype.Split('.');
            return StrToObject(
                Type.GetType("System." + tempAssemblyByTypeObject[tempAssemblyByTypeObject.GetUpperBound(0)]),
                aValue);
        }

        public static object StrToObject(Type aType, string aValue)
        {
            // Dispatches on the TypeCode, so an enum type parses as its underlying integer type,
            // and other non-primitive types map to Object and get the text back.
            return StrToObject(Type.GetTypeCode(aType), aValue);
        }

        // Convert string type + value into object
        public static object StrToObject(TypeCode aType, string aValue)
        {
            // Parsing uses the current culture and throws on text that does not fit, such as "abc"
            // for Int32. Char, Object and unlisted codes return the whole string, not a single
            // character.
            switch (aType)
            {
                case TypeCode.Boolean:
                    return bool.Parse(aValue);
                case TypeCode.Byte:
                    return byte.Parse(aValue);
                case TypeCode.Char:
                case TypeCode.Object:
                case TypeCode.String:
                    return aValue;
                case TypeCode.DateTime:
                    return DateTime.Parse(aValue);
                case TypeCode.DBNull:
                    return DBNull.Value;
                case TypeCode.Decimal:
                    return decimal.Parse(aValue);
                case TypeCode.Double:
                    return double.Parse(aValue);
                case TypeCode.Int16:
                    return short.Parse(aValue);
                case TypeCode.Int32:
                    return int.Parse(aValue);
                case TypeCode.Int64:
                    return long.Parse(aValue);
                case TypeCode.Empty:
                    return null;
                case TypeCode.Single:
                    return float.Parse(aValue);
                case TypeCode.SByte:
                    return sbyte.Parse(aValue);
                case TypeCode.UInt16:
                    return ushort.Parse(aValue);
                case TypeCode.UInt32:
                    return uint.Parse(aValue);
                case TypeCode.UInt64:
                    return ulong.Parse(aValue);
                default:
                    return aValue;
            }
        }

        /// <summary>
        /// Copies the files of a folder and then recurses into each subfolder, creating destination
        /// folders as needed. Paths are joined with a backslash.
        /// </summary>
        public static void DirCopy(DirectoryInfo aDirOrg, DirectoryInfo aDirDst)
        {
            try
            {
                if (!aDirOrg.Exists)
                {
                    throw new InvalidOperationException("Error Copy Dir in:" + aDirOrg.FullName + " doesnt exists");
                }
                if (!aDirDst.Exists)
                {
                    aDirDst.Create();
                }
                foreach (FileInfo vFile in aDirOrg.GetFiles())
                {
                    // CopyTo does not overwrite, so a file of the same name already in the
                    // destination makes the copy fail. Files copied before the failure remain.
                    vFile.CopyTo(aDirDst.FullName + @"\" + vFile.Name);
                }
                foreach (DirectoryInfo vDirSrc in aDirOrg.GetDirectories())
                {
                    DirectoryInfo vDirDst = new DirectoryInfo(aDirDst.FullName + @"\" + vDirSrc.Name);
                    DirCopy(vDirSrc, vDirDst);
                }
            }
            catch (Exception ex)
            {
                // Every failure, including a missing source, is rethrown with only the message. A
                // failure in a nested folder therefore carries the prefix once per level it passes
                // through.
                throw new InvalidOperationException("DirCopy failed with the exception: " + ex.Message);
            }
        }

        /// <summary>
        /// Accepts yes, x, on, true and si in any letter case. Everything else, including "1" and
        /// "", is false, and a null string throws.
        /// </summary>
        public static bool StrToBool(string aStr)
        {
            string aStringLow = aStr.ToLower();
            if (aStringLow == "yes" || aStringLow == "x" || aStringLow == "on" || aStringLow == "true" ||
                aStringLow == "si")
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Parses the XML from its UTF-8 bytes, loads the stylesheet from xsltPath, and returns the
        /// transformation output as a string.
        /// </summary>
        public static string GetHtmlFromXML(string xsltPath, XsltArgumentList arguments, string xml)
        {
            MemoryStream xmlStream = new MemoryStream(System.Text.Encoding.UTF8.GetBytes(xml));
            // DTDs are prohibited and no resolver is set while parsing. This runs before the try,
            // so malformed XML throws unwrapped, while stylesheet and transform errors are wrapped
            // below.
            XPathDocument xpathdocument = new XPathDocument(XmlReader.Create(xmlStream, new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null }));
            StringWriter htmlWriter = new StringWriter();
            XslCompiledTransform transform = new XslCompiledTransform();

            try
            {
                transform.Load(xsltPath);
                transform.Transform(xpathdocument, arguments, htmlWriter);
                return htmlWriter.ToString();
            }
            catch (Exception ex)
            {
                throw new InvalidOperationException("Taltaria - GetHtmlFromXML", ex);
            }
            finally
            {
                xmlStream.Dispose();
                htmlWriter.Dispose();
            }
        }
        /// <summary>
        /// Downloads xmlUrl and loads the response into an XmlDocument with no resolver for
        /// external references. Any failure is wrapped with the URL in its message.
        /// </summary>
        public static XmlDocument GetXMLFromUrl(string xmlUrl)
        {
            Stream stream = null;
            try
            {
                stream = WebRequest.Create(xmlUrl).GetResponse().GetResponseStream();
                XmlDocument doc = new XmlDocument();
                doc.XmlResolver = null;
                doc.Load(stream);
                return doc;
            }
            catch (Exception ex)
            {
                throw new InvalidOperationException("Acl - GetXMLFromUrl:" + xmlUrl, ex);
            }
            finally
            {
                // Closes the response stream whether loading succeeded or not; the null check
                // covers a failure before the stream was obtained.
                stream?.Dispose();
            }
        }
        /// <summary>
        /// Walks the InnerException chain recursively, so an exception wrapping two others yields
        /// three messages. Each inner message follows a newline and an "Inner exception:" heading.
        /// </summary>
        public static string ReadInnerExceptions(Exception ex)
        {
            string msg = ex.Message;
            if (ex.InnerException != null)
            {
                msg += Environment.NewLine + "Inner exception: " + Environment.NewLine + ReadInnerExceptions(ex.InnerException);
            }

            return msg;
        }

        /// <summary>
        /// Rotates the pixels according to property 0x112 and returns the image re-encoded as JPEG,
        /// whatever the input format. Images without that property, or with a value other than 3, 6
        /// or 8, are re-encoded unrotated.
        /// </summary>
        public static byte[] RotateAndDeleteExif(byte[] byteStream)
        {
            MemoryStream ms = new MemoryStream(byteStream);
            RotateFlipType rotateFlip = RotateFlipType.RotateNoneFlipNone;
            Bitmap original = (Bitmap)Bitmap.FromStream(ms);
            foreach (System.Drawing.Imaging.PropertyItem prop in original.PropertyItems)
            {
                if (prop.Id == 0x112)
                {
                    // The property value is read as a 16-bit integer from its first two bytes, low
                    // byte first.
                    switch (BitConverter.ToInt16(prop.Value, 0))
                    {
                        case 1:
                            rotateFlip = RotateFlipType.RotateNoneFlipNone;
                            break;
                        case 3:
                            rotateFlip = RotateFlipType.Rotate180FlipNone;
                            break;
                        case 6:
                            rotateFlip = RotateFlipType.Rotate90FlipNone;
                            break;
                        case 8:
                            rotateFlip = RotateFlipType.Rotate270FlipNone;
                            break;
                    }
                }
            }

            if (rotateFlip != RotateFlipType.RotateNoneFlipNone)
            {
                System.Drawing.Imaging.PropertyItem itemPropExif = original.GetPropertyItem(0x112);
                original.RotateFlip(rotateFlip);
                // Zeroing the low byte turns a stored 3, 6 or 8 into 0, so the property no longer
                // records the rotation just applied to the pixels.
                itemPropExif.Value[0] = Convert.ToByte(0);
                original.SetPropertyItem(itemPropExif);
            }
            MemoryStream ms2 = new MemoryStream();
            original.Save(ms2, System.Drawing.Imaging.ImageFormat.Jpeg);
            byte[] imgG = ms2.GetBuffer();
            original.Dispose();
            ms2.Close();

            return imgG;
        }

        /// <summary>
        /// Returns null for any extension other than png, jpg, jpeg or gif, compared in lower case
        /// so "PHOTO.JPG" qualifies. Otherwise it returns a thumbnail in the format matching the
        /// extension.
        /// </summary>
        public static byte[] GetMiniature(string filePath, int width, int height)
        {
            // A zero size becomes 75.
            width = (IsBlank(width) || width == 0) ? 75 : width;
            height = (IsBlank(height) || height == 0) ? 75 : height;

            string extension = Path.GetExtension(filePath).ToLowerInvariant();
            string[] validExtensions = [".png", ".jpeg", ".jpg", ".gif"];
            ImageFormat imgFormat;
            byte[] srcImageS = null;

            if (validExtensions.Contains(extension))
            {
                switch (extension)
                {
                    case ".png":
                        imgFormat = ImageFormat.Png;
                        break;
                    case ".jpg":
                    case ".jpeg":
                        imgFormat = ImageFormat.Jpeg;
                        break;
                    case ".gif":
                        imgFormat = ImageFormat.Gif;
                        break;
                    default:
                        imgFormat = ImageFormat.Png;
                        break;
                }

                MemoryStream ms = new MemoryStream();
                Image s_image = Image.FromFile(filePath);
                int xWidth = s_image.Width;
                int xHeight = s_image.Height;
                Image.GetThumbnailImageAbort myCallback = () => false;
                // Each requested side is capped at the source size on its own, so a 50x200 request
                // on a 40x300 image yields 40x200, and the aspect ratio is not kept. The callback
                // is required by GetThumbnailImage and never aborts.
                Image s_image2 = s_image.GetThumbnailImage((width > xWidth) ? xWidth : width, (height > xHeight) ? xHeight : height, myCallback, IntPtr.Zero);
                s_image2.Save(ms, imgFormat);
                srcImageS = ms.GetBuffer();
                s_image2.Dispose();
                s_image.Dispose();
                ms.Close();
            }

            return srcImageS;
        }

        /// <summary>
        /// Adds a styles part holding two fonts, one empty fill, one empty border and five cell
        /// formats, and saves it. The order in which formats are appended fixes the StyleIndex
        /// values DataSetToExcel writes, so inserting a format earlier shifts every index after it.
        /// </summary>
        public static WorkbookStylesPart Worksheet_Style(SpreadsheetDocument document)
        {
            // Create a Stylesheet.
            WorkbookStylesPart stylesPart = document.WorkbookPart.AddNewPart<WorkbookStylesPart>();
            Stylesheet stylesheet = new Stylesheet();

            // To refer the available styles.
            // 0 – Normal
            // 1 – Header
            // 2 – Date
            // 3 – Number
            // 4 – Integer

            // Declare the font types are going to use.
            Font fontDefault = new Font();
            FontName fontNameDefault = new() { Val = "Arial" };
            FontSize fontSizeDefault = new() { Val = 11 };
            fontDefault.Append(fontNameDefault);
            fontDefault.Append(fontSizeDefault);
            // The bold font has no name or size of its own. As font index 1, it is referenced by
            // cell format 1 for header cells.
            Font fontBold = new();
            Bold boldFont = new();
            fontBold.Append(boldFont);
            Fonts fonts = new();
            fonts.Append(fontDefault);
            fonts.Append(fontBold);

            // Declare fills
            Fill fill = new();

            Fills fills = new();
            fills.Append(fill);

            // Declare borders
            Border border = new();
            Borders borders = new();
            borders.Append(border);

            // Declare cell formats
            CellFormats cellFormats = new();

            CellFormat cellFormatDefault = new()
            {
                FontId = 0,
                FillId = 0,
                BorderId = 0
            };

            CellFormat cellFormatBold = new()
            {
                FontId = 1
            };

            // ApplyNumberFormat makes the referenced number format id take effect for cells using
            // this format; the same holds for the next two formats.
            CellFormat cellFormatDate = new()
            {
                BorderId = 0,
                FillId = 0,
                FontId = 0,
                NumberFormatId = 14U,
                FormatId = 0,
                ApplyNumberFormat = true
            };
            CellFormat cellFormatNumber = new()
            {
                BorderId = 0,
                FillId = 0,
                FontId = 0,
                NumberFormatId = 4U,
                FormatId = 0,
                ApplyNumberFormat = true
            };
            CellFormat cellFormatInteger = new()
            {
                BorderId = 0,
                FillId = 0,
                FontId = 0,
                NumberFormatId = 1U,
                FormatId = 0,
                ApplyNumberFormat = true
            };
            // The append order gives indices 0 to 4: default, bold, date, number, integer.
            cellFormats.Append(cellFormatDefault);
            cellFormats.Append(cellFormatBold);
            cellFormats.Append(cellFormatDate);
            cellFormats.Append(cellFormatNumber);
            cellFormats.Append(cellFormatInteger);


            stylesheet.Append(fonts);
            stylesheet.Append(fills);
            stylesheet.Append(borders);
            stylesheet.Append(cellFormats);

            stylesPart.Stylesheet = stylesheet;
            stylesPart.Stylesheet.Save();

            return stylesPart;
        }

        /// <summary>
        /// Deletes any file at Path, then writes one worksheet per DataTable. Each sheet is named
        /// after its table, numbered from 1, and holds a bold header row of column names followed
        /// by one row per data row. The method either returns true or throws
        /// InvalidOperationException, so false is never returned.
        /// </summary>
        public static bool DataSetToExcel(string Path, DataSet ds)
        {
            bool result = false;
            try
            {
                if (File.Exists(Path))
                {
                    File.Delete(Path);
                }
                using (SpreadsheetDocument document = SpreadsheetDocument.Create(Path, SpreadsheetDocumentType.Workbook))
                {
                    WorkbookPart workbookpart = document.AddWorkbookPart();
                    _ = (workbookpart.Workbook = new Workbook());
                    Sheets sheets = workbookpart.Workbook.AppendChild(new Sheets());
                    // The stylesheet is added before any cell refers to a StyleIndex.
                    Worksheet_Style(document);

                    int _sheetId = 0;
                    foreach (DataTable table in ds.Tables)
                    {
                        var sheetPart = workbookpart.AddNewPart<WorksheetPart>();
                        SheetData sheetData = new();
                        sheetPart.Worksheet = new Worksheet(sheetData);

                        _sheetId++;
                        Sheet sheet = new()
                        {
                            Id = workbookpart.GetIdOfPart(sheetPart),
                            SheetId = Convert.ToUInt32(_sheetId),
                            Name = table.TableName
                        };
                        sheets.Append(sheet);
                        // Constructing header

                        Row row = new();

                        // Column names are captured once, so every data row writes its cells in
                        // the header's order.
                        List<string> columns = new();
                        foreach (DataColumn column in table.Columns)
                        {
                            columns.Add(column.ColumnName);

                            Cell cell = new()
                            {
                                DataType = CellValues.String,
                                CellValue = new CellValue(column.ColumnName),
                                StyleIndex = 1U
                            };
                            _ = row.AppendChild(cell);
                        }

                        _ = sheetData.AppendChild(row);

                        // Adding the remaining data

                        foreach (DataRow dsrow in table.Rows)
                        {
                            row = new Row();

                            foreach (String col in columns)
                            {
                                Cell cell = new Cell();
                                // The branch follows the runtime type of each value, not the
                                // column's DataType. A DBNull in a DateTime column therefore takes
                                // the default branch and becomes an empty text cell.
                                switch (dsrow[col].GetType().Name)
                                {
                                    case "DateTime":
                                        cell.DataType = CellValues.Date;
                                        cell.StyleIndex = 2U;
                                        // Dates are stored as invariant yyyy-MM-ddTHH:mm:ss text
                                        // with the Date data type and style 2.
                                        cell.CellValue = new CellValue(((DateTime)dsrow[col]).ToString("s", CultureInfo.InvariantCulture));
                                        break;

                                    case "Boolean":
                                        cell.DataType = CellValues.String;
                                        cell.StyleIndex = 0;
                                        // Booleans are written as the text "True" or "False" with
                                        // the default style.
                                        cell.CellValue = new CellValue(Convert.ToString(dsrow[col], CultureInfo.CurrentCulture.DateTimeFormat));
                                        break;

                                    case "Int16":
                                    case "Int32":
                                    case "Int64":
                                    case "Byte":
                                    case "SByte":
                                    case "Single":
                                    case "UInt16":
                                    case "UInt32":
                                    case "UInt64":
                                        cell.DataType = CellValues.Number;
                                        cell.StyleIndex = 4U;
                                        cell.CellValue = new CellValue(Convert.ToString(dsrow[col]));
                                        break;

                                    case "Double":
                                    case "Decimal":
                                        cell.DataType = CellValues.Number;
                                        cell.StyleIndex = 3U;
                                        // Double and Decimal use invariant number formatting, so
                                        // 1234.5 is stored as "1234.5" whatever the current
                                        // culture.
                                        cell.CellValue = new CellValue(Convert.ToString(dsrow[col], CultureInfo.InvariantCulture.NumberFormat));
                                        break;

                                    default:
                                        cell.DataType = CellValues.String;
                                        cell.StyleIndex = 0U;
                                        cell.CellValue = new CellValue(Convert.ToString(dsrow[col]));
                                        break;
                                }
                                _ = row.AppendChild(cell);
                            }
                            _ = sheetData.AppendChild(row);
                        }
                    }
                    workbookpart.Workbook.Save();
                }
                result = true;
            }
            catch (Exception ex)
            {
                throw new InvalidOperationException(ex.Message, ex);
            }
            return result;
        }

        public static long fileSize(string path)
        {
            FileInfo fi = new(path);
            // A path that does not exist gives 0, so a missing file and an empty file both return
            // 0. An invalid or null path throws when the FileInfo is built.
            if (IsBlank(fi) || !fi.Exists)
            {
                return 0L;
            }
            else
            {
                return fi.Length;
            }
        }

        /// <summary>
        /// Converts an image received by the server into a base64 string and related to its path
        /// </summary>
        /// <param name="AbsolutePath"></param>
        /// <returns>Returns a string with a Base64 value of the image received</returns>
        public static string imgPathToB64(string AbsolutePath)
        {
            // Loads the file as an image, or a blank 400x128 bitmap when the file is missing, and
            // returns its encoded bytes as Base64.
            string iB64Img = "";
            Image image;
            if (File.Exists(AbsolutePath))
            {
                image = System.Drawing.Image.FromFile(AbsolutePath);
            }
            else
            {
                image = new Bitmap(400, 128);
            }

            using (System.IO.MemoryStream mStream = new System.IO.MemoryStream())
            {
                try
                {
                    // The image's own format is tried first. When no encoder exists for it, as for
                    // the new in-memory bitmap, PNG is used instead.
                    image.Save(mStream, image.RawFormat);
                }
                catch (Exception)
                {
                    image.Save(mStream, System.Drawing.Imaging.ImageFormat.Png);
                }

                iB64Img = Convert.ToBase64String(mStream.ToArray());
            }

            image.Dispose();
            return iB64Img;
        }
    }
}
