/*
 * Maps an enum type T to a single string column for NHibernate. Writes store the member's
 * System.ComponentModel Description text, or its name if it has none. Reads match the column text
 * against descriptions, then names. A member named Unknown is the fallback for unmatched text, so
 * T must declare it. Cached values use plain member names through Assemble and Disassemble.
 */
using System;
using System.ComponentModel;
using System.Reflection;
using NHibernate;
using NHibernate.SqlTypes;
using System.Data;
using System.Data.Common;
using NHibernate.Engine;
using NHibernate.UserTypes;

namespace Brinofen.Common.Data.UserConventions 
{
	[Serializable]
	public class StringEnumType<T> : IUserType 
	{
		/// <summary>
		/// Member name used both as the fallback when parsing and as the text that is written as
		/// database NULL.
		/// </summary>
		static readonly string Unknown = "Unknown";

		#region IUserType Members

		public bool Equals(object x, object y) 
		{
			// Two nulls compare as equal; a null and a value compare as not equal.
			if (x == null && y == null)
				return true;
			if (x == null || y == null)
				return false;

			var xEnum = (T) x;
			var yEnum = (T) y;
			return yEnum.ToString() == xEnum.ToString();
		}

		public int GetHashCode(object x) 
		{
			return x.GetHashCode();
		}

		public object NullSafeGet(DbDataReader rs, string[] names, ISessionImplementor session, object owner) 
		{
			if (names.Length != 1)
				throw new InvalidOperationException("names array has more than one element. can't handle this!");

			// A NULL column arrives as DBNull, which is not a string, so the read returns null
			// rather than an enum value.
			var val = rs[names[0]] as string;
			if (val != null) 
			{
				return GetEnumFromDescription(val);
			}
			return null;
		}

		public void NullSafeSet(DbCommand cmd, object value, int index, ISessionImplementor session) 
		{
			var parameter = (IDbDataParameter)cmd.Parameters[index];
			var enumValue = value == null ? null : GetEnumDescription((T)value);

			// Example: a member with Description "In progress" is written as that text, while a
			// member whose text is Unknown is written as NULL.
			if (value == null || enumValue == Unknown) 
			{
				parameter.Value = DBNull.Value;
			}
			else
				parameter.Value = enumValue;
		}

		public object DeepCopy(object value) {
			// Null becomes the Unknown member rather than staying null; other values are rebuilt
			// from their member name.
			if (value == null) return GetEnumFromDescription(Unknown);

			return GetEnumFromDescription(((T) value).ToString());
		}

		public object Replace(object original, object target, object owner) 
		{
			return original;
		}

		public object Assemble(object cached, object owner) 
		{
			T value;
			var stringValue = cached as string;
			if (stringValue != null) 
			{
				// Cached values are member names, so Enum.Parse restores them; a name that T does
				// not declare throws.
				value = (T) Enum.Parse(typeof (T), stringValue);
				return value;
			}

			return null;
		}

		public object Disassemble(object value) 
		{
			var enumValue = (T) value;
			if (enumValue != null) 
			{
				return enumValue.ToString();
			}
			return null;
		}

		public SqlType[] SqlTypes 
		{
			get { return new SqlType[] {new StringSqlType()}; }
		}

		public Type ReturnedType {
			get { return typeof (T); }
		}

		public bool IsMutable {
			get { return true; }
		}

		#endregion

		#region Hellpers

		static string GetEnumDescription(T value) {
			var fi = value.GetType().GetField(value.ToString());

			// Only the first Description attribute on the member is used.
			var attributes = (DescriptionAttribute[]) fi.GetCustomAttributes(typeof (DescriptionAttribute), false);
			if (attributes.Length > 0) return attributes[0].Description;
			return value.ToString();

		}

		static T GetEnumFromDescription(string value) {
			var enumType = typeof (T);
			// Each public enum constant is checked against its Description and then its name, in
			// declaration order. So "In progress" and "InProgress" both map to the same member,
			// and the first match wins.
			foreach (var field in enumType.GetFields()) {
				if (field.FieldType.IsEnum && field.FieldType.IsPublic) {
					var attributes = (DescriptionAttribute[]) field.GetCustomAttributes(typeof (DescriptionAttribute), false);
					if (attributes.Length > 0 && attributes[0].Description == value)
						return (T) field.GetRawConstantValue();
					if (field.GetValue(enumType).ToString() == value)
						return (T) field.GetRawConstantValue();
				}
			}

			// Text that matches nothing, such as "bogus", falls back to the Unknown member;
			// Enum.Parse throws if T has no such member.
			return (T) Enum.Parse(enumType, Unknown);
		}
		#endregion
	}
}
