// Stand-in for bp_SystemInfo of the outside runtime component bp_Runtime: facts of this system.
namespace bp_Runtime
{
    using System.Globalization;

    public class bp_SystemInfo
    {
        /// <summary>
        /// The date separator of the current culture.
        /// </summary>
        public string DatumTrennzeichen => CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator;
    }
}
