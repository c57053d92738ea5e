namespace Qualevia.Allgemein.DB;

/// <summary>
/// One object that is one row of a table: what SingleDBObj does with itself through BPDBEngine.
/// </summary>
public interface ISingleDBTable
{
	void Laden();

	void Speichern();

	void Loeschen();

	void ClearDBFields();

	long Exist();

	ISingleDBTable Clone();
}
