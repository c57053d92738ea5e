using System;
namespace Qualevia.Allgemein.DB;

/// <summary>
/// Thrown by BPDBEngine when a database connection is still not open after its attempts; the
/// programs catch it by its exact type.
/// </summary>
public class ExceptionOpenConnectionFailed : Exception
{
	public ExceptionOpenConnectionFailed() : base("Connection konnte nicht hergestellt werden!")
	{
	}
}
