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
		/// Same rule as frmMain.GetState: null without a PriceRegion item, and First() throws when
		/// it has no State.
		/// </summary>
		private static PriceRegionDefinitionPriceRegionState GetState(PriceRegionDefinition _Data)
		{
			PriceRegionDefinitionPriceRegionState result = null;
			object[] items = _Data.Items;
			foreach (object objectValue in items)
			{
				if (RuntimeHelpers.GetObjectValue(objectValue) is PriceRegionDefinitionPriceRegion)
				{
					result = ((PriceRegionDefinitionPriceRegion)objectValue).State.First();
					break;
				}
			}
			return result;
		}

		/// <summary>
		/// Depth-first search in array order. Each level's captions are checked before descending,
		/// so a state beats a country and a country beats its regions. Among duplicate captions the
		/// first match wins; returns an empty string when nothing matches.
		/// </summary>
		private static string GetCodeForCaption(object _Data, string ACaption)
		{
			string text = string.Empty;
			if (_Data is PriceRegionDefinition)
			{
				PriceRegionDefinitionPriceRegionState state = GetState((PriceRegionDefinition)_Data);
				if (!Information.IsNothing(state))
				{
					// Ordinal, case-sensitive: captions differing only in case do not match.
					if (Operators.CompareString(state.Caption, ACaption, TextCompare: false) == 0)
					{
						return state.ID;
					}
					text = GetCodeForCaption(state, ACaption);
					// A match whose ID is empty counts as not found, so the search goes on.
					if (!string.IsNullOrEmpty(text))
					{
						return text;
					}
				}
			}
			// The type checks are separate ifs, but any one argument matches only one of them.
			if (_Data is PriceRegionDefinitionPriceRegionState)
			{
				PriceRegionDefinitionPriceRegionStateCountry[] country = ((PriceRegionDefinitionPriceRegionState)_Data).Country;
				foreach (PriceRegionDefinitionPriceRegionStateCountry priceRegionDefinitionPriceRegionStateCountry in country)
				{
					if (Operators.CompareString(priceRegionDefinitionPriceRegionStateCountry.Caption, ACaption, TextCompare: false) == 0)
					{
						return priceRegionDefinitionPriceRegionStateCountry.ID;
					}
					text = GetCodeForCaption(priceRegionDefinitionPriceRegionStateCountry, ACaption);
					if (!string.IsNullOrEmpty(text))
					{
						return text;
					}
				}
			}
			if (_Data is PriceRegionDefinitionPriceRegionStateCountry)
			{
				PriceRegionDefinitionPriceRegionStateCountryRegion[] region = ((PriceRegionDefinitionPriceRegionStateCountry)_Data).Region;
				foreach (PriceRegionDefinitionPriceRegionStateCountryRegion priceRegionDefinitionPriceRegionStateCountryRegion in region)
				{
					if (Operators.CompareString(priceRegionDefinitionPriceRegionStateCountryRegion.Caption, ACaption, TextCompare: false) == 0)
					{
						return priceRegionDefinitionPriceRegionStateCountryRegion.ID;
					}
				}
			}
			return text;
		}

		/// <summary>
		/// Mirror of GetCodeForCaption with ID and caption swapped; same order, precedence and
		/// empty-string result.
		/// </summary>
		private static string GetCaptionForCode(object _Data, string ACode)
		{
			string text = string.Empty;
			if (_Data is PriceRegionDefinition)
			{
				PriceRegionDefinitionPriceRegionState state = GetState((PriceRegionDefinition)_Data);
				if (!Information.IsNothing(state))
				{
					if (Operators.CompareString(state.ID, ACode, TextCompare: false) == 0)
					{
						return state.Caption;
					}
					text = GetCaptionForCode(state, ACode);
					if (!string.IsNullOrEmpty(text))
					{
						return text;
					}
				}
			}
			if (_Data is PriceRegionDefinitionPriceRegionState)
			{
				PriceRegionDefinitionPriceRegionStateCountry[] country = ((PriceRegionDefinitionPriceRegionState)_Data).Country;
				foreach (PriceRegionDefinitionPriceRegionStateCountry priceRegionDefinitionPriceRegionStateCountry in country)
				{
					if (Operators.CompareString(priceRegionDefinitionPriceRegionStateCountry.ID, ACode, TextCompare: false) == 0)
					{
						return priceRegionDefinitionPriceRegionStateCountry.Caption;
					}
					text = GetCaptionForCode(priceRegionDefinitionPriceRegionStateCountry, ACode);
					if (!string.IsNullOrEmpty(text))
					{
						return text;
					}
				}
			}
			if (_Data is PriceRegionDefinitionPriceRegionStateCountry)
			{
				PriceRegionDefinitionPriceRegionStateCountryRegion[] region = ((PriceRegionDefinitionPriceRegionStateCountry)_Data).Region;
				foreach (PriceRegionDefinitionPriceRegionStateCountryRegion priceRegionDefinitionPriceRegionStateCountryRegion in region)
				{
					if (Operators.CompareString(priceRegionDefinitionPriceRegionStateCountryRegion.ID, ACode, TextCompare: false) == 0)
					{
						return priceRegionDefinitionPriceRegionStateCountryRegion.Caption;
					}
				}
			}
			return text;
		}
	}
}
