/*
 * Abstract base for an object mapped to one table: subclasses supply the database and table name,
 * and each operation (load, save, delete, clear, exist, clone) hands this object to BPDBEngine,
 * which does the work. The two field-name collections and the last load error are state kept on
 * the object for that engine and start as null and 0.
 */
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
namespace Qualevia.Allgemein.DB;

public abstract class SingleDBObj : ISingleDBTable
	{
		private long mvarLastBaseClass_LadenError;

		private Collection mvarCollOfExcludedFieldNames;

		private Collection mvarCollOfTakeFieldNames;

		public abstract string FullDatabaseName { get; set; }

		public abstract string TabellenName { get; }

		public long LastBaseClass_LadenError
		{
			get
			{
				return mvarLastBaseClass_LadenError;
			}
			set
			{
				mvarLastBaseClass_LadenError = value;
			}
		}

		public Collection CollOfExcludedFieldNames
		{
			get
			{
				return mvarCollOfExcludedFieldNames;
			}
			set
			{
				mvarCollOfExcludedFieldNames = value;
			}
		}

		public Collection CollOfTakeFieldNames
		{
			get
			{
				return mvarCollOfTakeFieldNames;
			}
			set
			{
				mvarCollOfTakeFieldNames = value;
			}
		}

		protected SingleDBObj()
		{
			mvarLastBaseClass_LadenError = 0L;
			mvarCollOfExcludedFieldNames = null;
			mvarCollOfTakeFieldNames = null;
		}

		/// <summary>
		/// Same as Laden but passes false as the engine's second argument, where Laden leaves it at
		/// its default.
		/// </summary>
		public void Laden_NoMsg()
		{
			BPDBEngine.Laden(this, false);
		}

		public virtual void Laden()
		{
			BPDBEngine.Laden(this);
		}

		public virtual void Speichern()
		{
			BPDBEngine.Speichern(this);
		}

		public virtual void Loeschen()
		{
			BPDBEngine.Loeschen(this);
		}

		public virtual void ClearDBFields()
		{
			BPDBEngine.ClearDBFields(this);
		}

		public virtual long Exist()
		{
			return BPDBEngine.Exist(this);
		}

		public virtual ISingleDBTable Clone()
		{
			return BPDBEngine.Clone(this);
		}
	}
