/*
 * Exposes the price-region data to COM callers. Each instance deserializes the embedded
 * PriceRegionDef XML resource in its constructor and keeps the resulting tree in _Data.
 * GetPriceRegion hands that tree to a modal frmMain picker. CodeToCaption and CaptionToCode pass
 * it to the lookups in modUtils.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.CodeDom.Compiler;
using System.IO;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Xml.Serialization;
using bp_DBDPriceRegion.My;
using bp_DBDPriceRegion.My.Resources;

namespace bp_DBDPriceRegion
{
	[Guid("79b3e6df-6b68-4894-b5a8-ecb4220a8a5d")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComClass("79b3e6df-6b68-4894-b5a8-ecb4220a8a5d", "453ce93e-802f-45b4-bd8f-d324df66da4e", "f3a70abe-2be3-4fa8-a674-1de19e680a88")]
	public class clsDBDPriceRegion : clsDBDPriceRegion._clsDBDPriceRegion
	{
		[ComVisible(true)]
		[Guid("453ce93e-802f-45b4-bd8f-d324df66da4e")]
		public interface _clsDBDPriceRegion
		{
			/// <summary>
			/// Fixed dispatch IDs let late-bound callers reach the three methods by number.
			/// </summary>
			[DispId(1)]
			string GetPriceRegion(string ADefault);
			[DispId(2)]
			string CodeToCaption(string ACode);
			[DispId(3)]
			string CaptionToCode(string ACaption);
		}

		/// <summary>
		/// These constants match the GUIDs given to the ComClass and Guid attributes above.
		/// </summary>
		public const string ClassId = "79b3e6df-6b68-4894-b5a8-ecb4220a8a5d";

		public const string InterfaceId = "453ce93e-802f-45b4-bd8f-d324df66da4e";

		public const string EventsId = "f3a70abe-2be3-4fa8-a674-1de19e680a88";

		private PriceRegionDefinition _Data;

		public clsDBDPriceRegion()
		{
			_Data = null;
			Initialize();
		}

		private void Initialize()
		{
			// The guard keeps data that is already loaded if Initialize runs again.
			if (Information.IsNothing(_Data))
			{
				XmlSerializer xmlSerializer = new XmlSerializer(typeof(PriceRegionDefinition));
				StringReader stringReader = new StringReader(Resources.PriceRegionDef);
				stringReader.ToString();
				_Data = (PriceRegionDefinition)xmlSerializer.Deserialize(stringReader);
				stringReader.Close();
				stringReader.Dispose();
			}
		}

		public string GetPriceRegion(string ADefault)
		{
			// ADefault also tells the dialog which node to preselect, and it is returned unchanged
			// when the dialog ends with anything other than OK.
			string priceRegion = ADefault;
			frmMain dialog = new frmMain(_Data, ADefault);
			if (dialog.ShowDialog() == DialogResult.OK)
			{
				priceRegion = dialog.PriceRegion;
			}
			return priceRegion;
		}

		public string CodeToCaption(string ACode)
		{
			return modUtils.CodeToCaption(_Data, ACode);
		}

		public string CaptionToCode(string ACaption)
		{
			return modUtils.CaptionToCode(_Data, ACaption);
		}
	}
}
