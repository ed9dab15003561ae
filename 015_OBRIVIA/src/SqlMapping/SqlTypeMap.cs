/*
 * Maps .NET types to SQL Server parameter types through a lookup table that the static constructor
 * fills once. Nullable types are unwrapped to their underlying type first, and any type not in the
 * table raises an ArgumentException.
 */
using System;
using System.Collections.Generic;
using System.Data;
using App.Strings;

namespace SqlMapping
{
    class SqlTypeMap
    {
        /// <summary>
        /// Shared by every call and only written in the static constructor, so lookups need no
        /// locking.
        /// </summary>
        private static Dictionary<Type,SqlDbType> typeMap;

        static SqlTypeMap()
        {

            typeMap = new Dictionary<Type, SqlDbType>();
            typeMap[typeof(string)] = SqlDbType.NVarChar;
            typeMap[typeof(char[])] = SqlDbType.NVarChar;
            typeMap[typeof(byte)] = SqlDbType.TinyInt;
            typeMap[typeof(short)] = SqlDbType.SmallInt;
            typeMap[typeof(int)] = SqlDbType.Int;
            typeMap[typeof(long)] = SqlDbType.BigInt;
            typeMap[typeof(byte[])] = SqlDbType.Image;
            typeMap[typeof(bool)] = SqlDbType.Bit;
            typeMap[typeof(DateTime)] = SqlDbType.DateTime2;
            typeMap[typeof(DateTimeOffset)] = SqlDbType.DateTimeOffset;
            typeMap[typeof(decimal)] = SqlDbType.Money;
            typeMap[typeof(float)] = SqlDbType.Real;
            typeMap[typeof(double)] = SqlDbType.Float;
            typeMap[typeof(TimeSpan)] = SqlDbType.Time;
        }

        public static SqlDbType GetSqlDbType(Type type)
        {
            // For example int? becomes int, which maps to SqlDbType.Int; a type that is not
            // nullable passes through unchanged.
            type = Nullable.GetUnderlyingType(type) ?? type; //handling nullable types
            if (typeMap.ContainsKey(type)) return typeMap[type];
            // Any type without an entry, such as Guid or an enum type, ends up here.
            throw new ArgumentException(type.FullName + StringTable.GetString156());
        }

        /// <summary>
        /// Generic form that forwards typeof(T) to the Type overload.
        /// </summary>
        public static SqlDbType GetSqlDbType<T>()
        {
            return GetSqlDbType(typeof(T));
        }

    }
}
