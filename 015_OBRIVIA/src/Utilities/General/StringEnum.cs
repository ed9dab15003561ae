/*
 * Maps enum members to and from the text in their StringValue attribute, using reflection.
 * GetStringValue finds a member's field by its name and reads the attribute. Parse scans the
 * enum's public static fields for matching text.
 */
using System;
using System.Reflection;

namespace OBRIVIA.Utilities.General
{
    /// <summary>The text that an enum member carries in its StringValue attribute.</summary>
    [AttributeUsage(AttributeTargets.Field)]
    public class StringValueAttribute : Attribute
    {
        public StringValueAttribute(string value)
        {
            Value = value;
        }

        public string Value { get; }
    }

    public static class StringEnum
    {
        public static string GetStringValue(Enum value)
        {
            // A value that is not a single defined member, such as a cast number, has no field of
            // that name, so the result is null.
            FieldInfo field = value.GetType().GetField(value.ToString());
            return field?.GetCustomAttribute<StringValueAttribute>()?.Value;
        }

        /// <summary>The member of enumType whose StringValue is text, or null when none is.</summary>
        public static object Parse(Type enumType, string text, bool ignoreCase)
        {
            var comparison = ignoreCase ? StringComparison.OrdinalIgnoreCase : StringComparison.Ordinal;
            // When two members carry the same text, the first field found wins. With ignoreCase,
            // "ABC" matches "abc".
            foreach (FieldInfo field in enumType.GetFields(BindingFlags.Public | BindingFlags.Static))
            {
                var attribute = field.GetCustomAttribute<StringValueAttribute>();
                if (attribute != null && string.Equals(attribute.Value, text, comparison))
                    return field.GetValue(null);
            }
            // Returns null for text that no member carries, where Enum.Parse would throw.
            return null;
        }
    }
}
