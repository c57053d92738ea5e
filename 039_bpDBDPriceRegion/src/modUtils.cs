/*
 * Translates between IDs and captions by searching the price-region tree depth first. Both public
 * wrappers pass the whole definition to a private recursive search. The search starts at the state
 * found by GetState and checks that state, then each country followed by its regions. Countries
 * and regions are taken in the arrays' current order, which AddNodes in frmMain may have sorted by
 * caption. The first case-sensitive match wins, and an empty string means nothing matched.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.CodeDom.Compiler;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using System.Runtime.CompilerServices;

namespace bp_DBDPriceRegion
{
	[StandardModule]
	internal sealed class modUtils
	{
		public static string CodeToCaption(PriceRegionDefinition AData, string ACode)
		{
			return GetCaptionForCode(AData, ACode);
		}

		public static string CaptionToCode(PriceRegionDefinition AData, string ACaption)
		{
			return GetCodeForCaption(AData, ACaption);
		}

		/// <summary>
		/// Duplicates frmMain.GetState: takes the first State of the first
		/// PriceRegionDefinitionPriceRegion in Items, or returns null if Items holds none.
		/// </summary>
		private static PriceRegionDefinitionPriceRegionState GetState(PriceRegionDefinition _Data)
		{
			PriceRegionDefinitionPriceRegionState result = null;
			object[] items = _Data.Items;
			foreach (object objectValue in items)
			{
				if (objectValue is PriceRegionDefinitionPriceRegion)
				{
					result = ((PriceRegionDefinitionPriceRegion)objectValue).State.First();
					break;
				}
			}
			return result;
		}

		/// <summary>
		/// Example: for a state with country C1 holding regions R1 and R2, a search for R2's
		/// caption checks the state, then C1, R1 and R2, and returns R2's ID. An empty result from
		/// a subtree counts as no match, so the loop moves on.
		/// </summary>
		private static string GetCodeForCaption(object _Data, string ACaption)
		{
			string code = string.Empty;
			if (_Data is PriceRegionDefinition)
			{
				PriceRegionDefinitionPriceRegionState state = GetState((PriceRegionDefinition)_Data);
				if (!Information.IsNothing(state))
				{
					if (Operators.CompareString(state.Caption, ACaption, TextCompare: false) == 0)
					{
						return state.ID;
					}
					code = GetCodeForCaption(state, ACaption);
					if (!string.IsNullOrEmpty(code))
					{
						return code;
					}
				}
			}
			// When the definition branch finds nothing, _Data is still the definition, so this
			// test and the next fail and code stays empty.
			if (_Data is PriceRegionDefinitionPriceRegionState)
			{
				PriceRegionDefinitionPriceRegionStateCountry[] countries = ((PriceRegionDefinitionPriceRegionState)_Data).Country;
				foreach (PriceRegionDefinitionPriceRegionStateCountry country in countries)
				{
					if (Operators.CompareString(country.Caption, ACaption, TextCompare: false) == 0)
					{
						return country.ID;
					}
					code = GetCodeForCaption(country, ACaption);
					if (!string.IsNullOrEmpty(code))
					{
						return code;
					}
				}
			}
			// Regions are leaves, so only their captions are compared and there is no further
			// recursion.
			if (_Data is PriceRegionDefinitionPriceRegionStateCountry)
			{
				PriceRegionDefinitionPriceRegionStateCountryRegion[] regions = ((PriceRegionDefinitionPriceRegionStateCountry)_Data).Region;
				foreach (PriceRegionDefinitionPriceRegionStateCountryRegion region in regions)
				{
					if (Operators.CompareString(region.Caption, ACaption, TextCompare: false) == 0)
					{
						return region.ID;
					}
				}
			}
			return code;
		}

		/// <summary>
		/// Mirrors GetCodeForCaption with ID and Caption swapped: it matches IDs and returns the
		/// caption of the first hit.
		/// </summary>
		private static string GetCaptionForCode(object _Data, string ACode)
		{
			string caption = string.Empty;
			if (_Data is PriceRegionDefinition)
			{
				PriceRegionDefinitionPriceRegionState state = GetState((PriceRegionDefinition)_Data);
				if (!Information.IsNothing(state))
				{
					if (Operators.CompareString(state.ID, ACode, TextCompare: false) == 0)
					{
						return state.Caption;
					}
					caption = GetCaptionForCode(state, ACode);
					if (!string.IsNullOrEmpty(caption))
					{
						return caption;
					}
				}
			}
			if (_Data is PriceRegionDefinitionPriceRegionState)
			{
				PriceRegionDefinitionPriceRegionStateCountry[] countries = ((PriceRegionDefinitionPriceRegionState)_Data).Country;
				foreach (PriceRegionDefinitionPriceRegionStateCountry country in countries)
				{
					if (Operators.CompareString(country.ID, ACode, TextCompare: false) == 0)
					{
						return country.Caption;
					}
					caption = GetCaptionForCode(country, ACode);
					if (!string.IsNullOrEmpty(caption))
					{
						return caption;
					}
				}
			}
			if (_Data is PriceRegionDefinitionPriceRegionStateCountry)
			{
				PriceRegionDefinitionPriceRegionStateCountryRegion[] regions = ((PriceRegionDefinitionPriceRegionStateCountry)_Data).Region;
				foreach (PriceRegionDefinitionPriceRegionStateCountryRegion region in regions)
				{
					if (Operators.CompareString(region.ID, ACode, TextCompare: false) == 0)
					{
						return region.Caption;
					}
				}
			}
			return caption;
		}
	}
}
