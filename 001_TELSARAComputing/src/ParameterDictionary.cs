/*
 * Collects request parameters as strings, converting typed values with invariant culture and
 * dropping any entry whose key or value is null or empty. Add(string, object) picks a text form
 * from the runtime type and passes it to Add(string, string), which does the filtering. Enum
 * values are mapped to their EnumMember names through a per-type table that is built once by
 * reflection and cached in a static concurrent dictionary shared by all instances.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using TELSARA.Common.Utils;
using Newtonsoft.Json;
using System.Globalization;
using System.Runtime.Serialization;
using System.Reflection;

namespace TELSARA.Computing
{
    public class ParameterDictionary : Dictionary<String, String>
    {
        /// <summary>
        /// A 24-hour clock with no fraction or zone, so sub-second parts and DateTimeKind are not
        /// sent.
        /// </summary>
        const string DateTimeFormat = "yyyy-MM-dd HH:mm:ss";

        /// <summary>
        /// A boxed nullable is either null or the plain value, so the DateTime?, int? and similar
        /// tests also match plain values, and .Value is never reached with null.
        /// </summary>
        public void Add(string key, object value)
        {
            string result;
            if (value == null)
            {
                result = null;
            }
            else if (value is string)
            {
                result = (string)value;
            }
            else if (value is DateTime?)
            {
                result = ((DateTime?)value).Value.ToString(DateTimeFormat, CultureInfo.InvariantCulture);
            }
            else if (value is int?)
            {
                result = ((int?)value).Value.ToString(CultureInfo.InvariantCulture);
            }
            else if (value is long?)
            {
                result = ((long?)value).Value.ToString(CultureInfo.InvariantCulture);
            }
            else if (value is double?)
            {
                result = ((double?)value).Value.ToString(CultureInfo.InvariantCulture);
            }
            else if (value is bool?)
            {
                // bool.ToString gives True or False; lowering turns these into true or false.
                result = ((bool?)value).Value.ToString(CultureInfo.InvariantCulture).ToLower();
            }
            else if (value is Enum)
            {
                result = _GetEnumMemberValue(value);
            }
            else
            {
                result = value.ToString();
            }

            // result is typed string, so this binds to the string overload below, where a null
            // value drops the entry.
            Add(key, result);
        }

        /// <summary>
        /// Hides the base Add, so the filtering applies only when the call is bound to
        /// ParameterDictionary, not through a Dictionary or IDictionary reference. A repeated
        /// non-empty key still throws ArgumentException from the base Add.
        /// </summary>
        public void Add(string key, string value)
        {
            if (!string.IsNullOrEmpty(key) && !string.IsNullOrEmpty(value))
            {
                base.Add(key, value);
            }
        }

        static ConcurrentDictionary<Type, Dictionary<String, String>> _enumMemberValueMapping = new ConcurrentDictionary<Type, Dictionary<string, string>>();

        private String _GetEnumMemberValue(Object value)
        {
            var enumType = value.GetType();

            Dictionary<String, String> mapping;
            // The lookup runs before taking the lock and again inside it, so each type is mapped
            // only once. The first read happens without the lock, which the concurrent dictionary
            // allows while another thread adds.
            if (!_enumMemberValueMapping.TryGetValue(enumType, out mapping))
            {
                lock (_enumMemberValueMapping)
                {
                    if (!_enumMemberValueMapping.TryGetValue(enumType, out mapping))
                    {
                        mapping = _CreateMapping(enumType);
                        _enumMemberValueMapping.TryAdd(enumType, mapping);
                    }
                }
            }

            string result;

            // The lookup uses the member name. A value with no single named member, such as a
            // number cast to the enum or a flag combination, is not in the table, so its ToString
            // text is used as is.
            if (!mapping.TryGetValue(value.ToString(), out result))
            {
                result = value.ToString();
            }

            return result;
        }

        private Dictionary<String, String> _CreateMapping(Type enumType)
        {
            var mapping = new Dictionary<String, String>();
            // For an enum, GetFields returns the static members plus the instance value__ field of
            // the underlying type; the type test keeps only the members.
            foreach (var field in enumType.GetFields())
            {
                if (field.FieldType != enumType)
                {
                    continue;
                }

                string key = field.Name;
                // Example: a member InProgress marked [EnumMember(Value = "in-progress")] maps to
                // in-progress; a member without the attribute, or with a null Value, maps to its
                // own name.
                string value = field.GetCustomAttributes(typeof(EnumMemberAttribute), false).Cast<EnumMemberAttribute>().Select(a => a.Value).SingleOrDefault() ?? field.Name;
                mapping.Add(key, value);
            }

            return mapping;
        }
    }
}
