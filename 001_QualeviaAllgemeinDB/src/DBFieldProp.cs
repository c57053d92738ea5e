/*
 * Plain record of public fields describing one database field: its key and requirement flags,
 * foreign-key target, text length, default, current value or BLOB bytes, .NET type and name.
 */
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using System;
namespace Qualevia.Allgemein.DB;

	public class DBFieldProp
	{
		public bool IsDBFieldAttr;

		public bool IsAutoIncrement;

		public bool IsPrimeryKey;

		public bool IsSecondaryKey;

		public bool IsRequired;

		public bool IsForeignKey;

		public bool IsBLOB;

		public string TableNameFK;

		public string FieldNameFK;

		public long LenText;

		public object DefaultValue;

		public object Value;

		public byte[] ValueBLOB;

		public Type Type;

		public string Name;
	}
