/*
 * Marks a property as a database column and carries its settings as named attribute arguments:
 * auto-increment, key, required, foreign-key and BLOB flags, the foreign-key table and field, a
 * text length and a default value. Each property only stores and returns its private field, with
 * no checks between them.
 */
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using System;
namespace Qualevia.Allgemein.DB;

	/// <summary>
	/// Allowed only on properties, once per property, and not inherited by overriding properties.
	/// </summary>
	[AttributeUsage(AttributeTargets.Property, AllowMultiple = false, Inherited = false)]
	public class IsDBFieldAttribute : Attribute
	{
		private bool mvarIsAutoIncrement;

		private bool mvarIsPrimeryKey;

		private bool mvarIsSecondaryKey;

		private bool mvarIsRequired;

		private bool mvarIsForeignKey;

		private bool mvarIsBLOB;

		private string mvarTableNameFK;

		private string mvarFieldNameFK;

		private long mvarLenText;

		private object mvarDefaultValue;

		public bool IsAutoIncrement
		{
			get
			{
				return mvarIsAutoIncrement;
			}
			set
			{
				mvarIsAutoIncrement = value;
			}
		}

		public bool IsPrimeryKey
		{
			get
			{
				return mvarIsPrimeryKey;
			}
			set
			{
				mvarIsPrimeryKey = value;
			}
		}

		public bool IsSecondaryKey
		{
			get
			{
				return mvarIsSecondaryKey;
			}
			set
			{
				mvarIsSecondaryKey = value;
			}
		}

		public bool IsRequired
		{
			get
			{
				return mvarIsRequired;
			}
			set
			{
				mvarIsRequired = value;
			}
		}

		public bool IsForeignKey
		{
			get
			{
				return mvarIsForeignKey;
			}
			set
			{
				mvarIsForeignKey = value;
			}
		}

		public bool IsBLOB
		{
			get
			{
				return mvarIsBLOB;
			}
			set
			{
				mvarIsBLOB = value;
			}
		}

		public string TableNameFK
		{
			get
			{
				return mvarTableNameFK;
			}
			set
			{
				mvarTableNameFK = value;
			}
		}

		public string FieldNameFK
		{
			get
			{
				return mvarFieldNameFK;
			}
			set
			{
				mvarFieldNameFK = value;
			}
		}

		public long LenText
		{
			get
			{
				return mvarLenText;
			}
			set
			{
				mvarLenText = value;
			}
		}

		public object DefaultValue
		{
			get
			{
				return mvarDefaultValue;
			}
			set
			{
				// GetObjectValue boxes a copy when the value is a boxed value type, so the stored
				// default does not share a mutable struct with the caller.
				mvarDefaultValue = RuntimeHelpers.GetObjectValue(value);
			}
		}

		/// <summary>
		/// Starting state: every flag false, both foreign-key names empty, LenText 0 and
		/// DefaultValue null.
		/// </summary>
		public IsDBFieldAttribute()
		{
			mvarIsAutoIncrement = false;
			mvarIsPrimeryKey = false;
			mvarIsSecondaryKey = false;
			mvarIsRequired = false;
			mvarIsForeignKey = false;
			mvarIsBLOB = false;
			mvarTableNameFK = "";
			mvarFieldNameFK = "";
			mvarLenText = 0L;
			mvarDefaultValue = default;
		}
	}
