using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Xml.Serialization;

namespace bp_DBDPriceRegion
{
	[Serializable]
	[XmlType(AnonymousType = true)]
	[XmlRoot(Namespace = "", IsNullable = false)]
	[GeneratedCode("xsd", "4.8.9037.0")]
	[DebuggerStepThrough]
	[DesignerCategory("code")]
	public class PriceRegionDefinition
	{
		private object[] itemsField;

		[XmlElement("PriceRegion", typeof(PriceRegionDefinitionPriceRegion), Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public object[] Items
		{
			get
			{
				return itemsField;
			}
			set
			{
				itemsField = value;
			}
		}
	}

	[Serializable]
	[XmlType(AnonymousType = true)]
	[GeneratedCode("xsd", "4.8.9037.0")]
	[DebuggerStepThrough]
	[DesignerCategory("code")]
	public class PriceRegionDefinitionPriceRegionVersion
	{
		private string idField;

		private string captionField;

		[XmlAttribute]
		public string ID
		{
			get
			{
				return idField;
			}
			set
			{
				idField = value;
			}
		}

		[XmlAttribute]
		public string Caption
		{
			get
			{
				return captionField;
			}
			set
			{
				captionField = value;
			}
		}
	}

	[Serializable]
	[XmlType(AnonymousType = true)]
	[GeneratedCode("xsd", "4.8.9037.0")]
	[DebuggerStepThrough]
	[DesignerCategory("code")]
	public class PriceRegionDefinitionPriceRegionState
	{
		private PriceRegionDefinitionPriceRegionStateCountry[] countryField;

		private string idField;

		private string captionField;

		[XmlElement("Country", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public PriceRegionDefinitionPriceRegionStateCountry[] Country
		{
			get
			{
				return countryField;
			}
			set
			{
				countryField = value;
			}
		}

		[XmlAttribute]
		public string ID
		{
			get
			{
				return idField;
			}
			set
			{
				idField = value;
			}
		}

		[XmlAttribute]
		public string Caption
		{
			get
			{
				return captionField;
			}
			set
			{
				captionField = value;
			}
		}
	}

	[Serializable]
	[XmlType(AnonymousType = true)]
	[GeneratedCode("xsd", "4.8.9037.0")]
	[DebuggerStepThrough]
	[DesignerCategory("code")]
	public class PriceRegionDefinitionPriceRegionStateCountry
	{
		private PriceRegionDefinitionPriceRegionStateCountryRegion[] regionField;

		private string idField;

		private string captionField;

		[XmlElement("Region", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public PriceRegionDefinitionPriceRegionStateCountryRegion[] Region
		{
			get
			{
				return regionField;
			}
			set
			{
				regionField = value;
			}
		}

		[XmlAttribute]
		public string ID
		{
			get
			{
				return idField;
			}
			set
			{
				idField = value;
			}
		}

		[XmlAttribute]
		public string Caption
		{
			get
			{
				return captionField;
			}
			set
			{
				captionField = value;
			}
		}
	}

	[Serializable]
	[XmlType(AnonymousType = true)]
	[GeneratedCode("xsd", "4.8.9037.0")]
	[DebuggerStepThrough]
	[DesignerCategory("code")]
	public class PriceRegionDefinitionPriceRegionStateCountryRegion
	{
		private string idField;

		private string captionField;

		[XmlAttribute]
		public string ID
		{
			get
			{
				return idField;
			}
			set
			{
				idField = value;
			}
		}

		[XmlAttribute]
		public string Caption
		{
			get
			{
				return captionField;
			}
			set
			{
				captionField = value;
			}
		}
	}
}
