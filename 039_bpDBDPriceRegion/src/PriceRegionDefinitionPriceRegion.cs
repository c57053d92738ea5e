using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Xml.Serialization;

namespace bp_DBDPriceRegion
{
	[Serializable]
	[XmlType(AnonymousType = true)]
	[GeneratedCode("xsd", "4.8.9037.0")]
	[DebuggerStepThrough]
	[DesignerCategory("code")]
	public class PriceRegionDefinitionPriceRegion
	{
		private PriceRegionDefinitionPriceRegionVersion[] versionField;

		private PriceRegionDefinitionPriceRegionState[] stateField;

		[XmlElement("Version", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public PriceRegionDefinitionPriceRegionVersion[] Version
		{
			get
			{
				return versionField;
			}
			set
			{
				versionField = value;
			}
		}

		[XmlElement("State", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public PriceRegionDefinitionPriceRegionState[] State
		{
			get
			{
				return stateField;
			}
			set
			{
				stateField = value;
			}
		}
	}
}
