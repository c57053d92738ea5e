/*
 * Modal picker that shows the price-region tree in a TreeView and reports the ID of the chosen
 * node. The constructor stores the data and the default ID, builds the controls, then walks the
 * tree recursively through LoadData and AddNodes. AddNodes adds a node for the state, each country
 * and each region, keyed by ID, and remembers the node whose ID matches the default. OnShown
 * focuses the tree and selects that node. The Ok button copies the selected node's Name into
 * PriceRegion before closing with OK, and clsDBDPriceRegion reads it afterwards.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Resources;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace bp_DBDPriceRegion
{
	[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated]
	internal class frmMain : Form
	{
		private IContainer components;

		[AccessedThroughProperty("Panel1")]
		private Panel _Panel1;

		[AccessedThroughProperty("Button2")]
		private Button _Button2;

		[AccessedThroughProperty("Button1")]
		private Button _Button1;

		[AccessedThroughProperty("Panel2")]
		private Panel _Panel2;

		[AccessedThroughProperty("TreeView1")]
		private TreeView _TreeView1;

		/// <summary>
		/// ID to preselect; AddNodes compares it case-sensitively against state, country and region
		/// IDs.
		/// </summary>
		private string _DefaultRegion;

		private PriceRegionDefinition _Data;

		/// <summary>
		/// Last node whose ID matched _DefaultRegion. Nodes are visited as state, then each country
		/// followed by its regions, so if IDs repeat, the last one visited wins.
		/// </summary>
		private TreeNode _SelectedNode;

		private string _PriceRegion;

		[DebuggerNonUserCode]
		protected override void Dispose(bool disposing)
		{
			try
			{
				if (disposing && components != null)
				{
					components.Dispose();
				}
			}
			finally
			{
				base.Dispose(disposing);
			}
		}

		[DebuggerStepThrough]
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmMain));
			Panel1 = new System.Windows.Forms.Panel();
			Button2 = new System.Windows.Forms.Button();
			Button1 = new System.Windows.Forms.Button();
			Panel2 = new System.Windows.Forms.Panel();
			TreeView1 = new System.Windows.Forms.TreeView();
			Panel1.SuspendLayout();
			Panel2.SuspendLayout();
			SuspendLayout();
			Panel1.Controls.Add(Button2);
			Panel1.Controls.Add(Button1);
			Panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
			Panel1.Location = new System.Drawing.Point(0, 331);
			Panel1.Name = "Panel1";
			Panel1.Size = new System.Drawing.Size(613, 47);
			Panel1.TabIndex = 1;
			Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			Button2.Location = new System.Drawing.Point(500, 11);
			Button2.Name = "Button2";
			Button2.Size = new System.Drawing.Size(102, 25);
			Button2.TabIndex = 1;
			Button2.Text = "&Abbruch";
			Button2.UseVisualStyleBackColor = true;
			Button1.Location = new System.Drawing.Point(381, 11);
			Button1.Name = "Button1";
			Button1.Size = new System.Drawing.Size(102, 25);
			Button1.TabIndex = 0;
			Button1.Text = "&Ok";
			Button1.UseVisualStyleBackColor = true;
			Panel2.Controls.Add(TreeView1);
			Panel2.Dock = System.Windows.Forms.DockStyle.Fill;
			Panel2.Location = new System.Drawing.Point(0, 0);
			Panel2.Name = "Panel2";
			Panel2.Size = new System.Drawing.Size(613, 331);
			Panel2.TabIndex = 2;
			TreeView1.Dock = System.Windows.Forms.DockStyle.Fill;
			TreeView1.FullRowSelect = true;
			TreeView1.Location = new System.Drawing.Point(0, 0);
			TreeView1.Name = "TreeView1";
			TreeView1.Size = new System.Drawing.Size(613, 331);
			TreeView1.TabIndex = 1;
			AcceptButton = Button1;
			AutoScaleDimensions = new System.Drawing.SizeF(6f, 14f);
			AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			CancelButton = Button2;
			ClientSize = new System.Drawing.Size(613, 378);
			Controls.Add(Panel2);
			Controls.Add(Panel1);
			Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
			MaximizeBox = false;
			MinimizeBox = false;
			Name = "frmMain";
			Text = "DBD Preis Regionen";
			Panel1.ResumeLayout(false);
			Panel2.ResumeLayout(false);
			ResumeLayout(false);
		}

		internal virtual Panel Panel1
		{
			get
			{
				return _Panel1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_Panel1 = value;
			}
		}

		internal virtual Button Button2
		{
			get
			{
				return _Button2;
			}
			// Unhooks Button2_Click from the previous button and hooks it to the new one, so the
			// assignment in InitializeComponent is what wires the handler.
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler eventHandler = Button2_Click;
				Button button = _Button2;
				if (button != null)
				{
					button.Click -= eventHandler;
				}
				_Button2 = value;
				button = _Button2;
				if (button != null)
				{
					button.Click += eventHandler;
				}
			}
		}

		internal virtual Button Button1
		{
			get
			{
				return _Button1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler eventHandler = Button1_Click;
				Button button = _Button1;
				if (button != null)
				{
					button.Click -= eventHandler;
				}
				_Button1 = value;
				button = _Button1;
				if (button != null)
				{
					button.Click += eventHandler;
				}
			}
		}

		internal virtual Panel Panel2
		{
			get
			{
				return _Panel2;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_Panel2 = value;
			}
		}

		internal virtual TreeView TreeView1
		{
			get
			{
				return _TreeView1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_TreeView1 = value;
			}
		}

		public string PriceRegion
		{
			get
			{
				return _PriceRegion;
			}
			set
			{
				_PriceRegion = value;
			}
		}

		/// <summary>
		/// A TreeView hides its selection while unfocused by default, so the tree is focused first
		/// to make the preselected node visible.
		/// </summary>
		protected override void OnShown(EventArgs e)
		{
			if (!TreeView1.Focused)
			{
				TreeView1.Focus();
			}
			if (!Information.IsNothing(_SelectedNode))
			{
				TreeView1.SelectedNode = _SelectedNode;
			}
		}

		/// <summary>
		/// Returns the culture-sensitive String.CompareTo order of the captions as an object; the
		/// Array.Sort lambdas in AddNodes convert it to int.
		/// </summary>
		private object CountryComparer(PriceRegionDefinitionPriceRegionStateCountry Value1, PriceRegionDefinitionPriceRegionStateCountry Value2)
		{
			return Value1.Caption.CompareTo(Value2.Caption);
		}

		private object RegionComparer(PriceRegionDefinitionPriceRegionStateCountryRegion Value1, PriceRegionDefinitionPriceRegionStateCountryRegion Value2)
		{
			return Value1.Caption.CompareTo(Value2.Caption);
		}

		public frmMain(PriceRegionDefinition AData, string ARegion = "")
		{
			_DefaultRegion = ARegion;
			_Data = AData;
			InitializeComponent();
			LoadData();
		}

		private void LoadData()
		{
			TreeView1.Nodes.Clear();
			AddNodes(TreeView1.Nodes, _Data);
		}

		/// <summary>
		/// Dispatches on the runtime type of the parameter, which shadows the field. A definition
		/// yields its first state, a state yields its countries and a country yields its regions.
		/// Regions are leaves and get no children.
		/// </summary>
		private void AddNodes(TreeNodeCollection nodes, object _Data)
		{
			if (_Data is PriceRegionDefinition)
			{
				PriceRegionDefinitionPriceRegionState state = GetState((PriceRegionDefinition)_Data);
				if (!Information.IsNothing(state))
				{
					TreeNode stateNode = nodes.Add(state.ID, state.Caption);
					if (Operators.CompareString(state.ID, _DefaultRegion, TextCompare: false) == 0)
					{
						_SelectedNode = stateNode;
					}
					AddNodes(stateNode.Nodes, state);
				}
			}
			if (_Data is PriceRegionDefinitionPriceRegionState)
			{
				// Array.Sort reorders the Country array in place, so the data shared with
				// clsDBDPriceRegion keeps caption order after the dialog closes.
				Array.Sort(((PriceRegionDefinitionPriceRegionState)_Data).Country, (PriceRegionDefinitionPriceRegionStateCountry a0, PriceRegionDefinitionPriceRegionStateCountry a1) => Conversions.ToInteger(CountryComparer(a0, a1)));
				PriceRegionDefinitionPriceRegionStateCountry[] countries = ((PriceRegionDefinitionPriceRegionState)_Data).Country;
				foreach (PriceRegionDefinitionPriceRegionStateCountry country in countries)
				{
					TreeNode countryNode = nodes.Add(country.ID, country.Caption);
					if (Operators.CompareString(country.ID, _DefaultRegion, TextCompare: false) == 0)
					{
						_SelectedNode = countryNode;
					}
					AddNodes(countryNode.Nodes, country);
				}
			}
			// Only a country continues past this point; the definition and state cases have
			// finished their work above.
			if (!(_Data is PriceRegionDefinitionPriceRegionStateCountry))
			{
				return;
			}
			Array.Sort(((PriceRegionDefinitionPriceRegionStateCountry)_Data).Region, (PriceRegionDefinitionPriceRegionStateCountryRegion a0, PriceRegionDefinitionPriceRegionStateCountryRegion a1) => Conversions.ToInteger(RegionComparer(a0, a1)));
			PriceRegionDefinitionPriceRegionStateCountryRegion[] regions = ((PriceRegionDefinitionPriceRegionStateCountry)_Data).Region;
			foreach (PriceRegionDefinitionPriceRegionStateCountryRegion region in regions)
			{
				TreeNode regionNode = nodes.Add(region.ID, region.Caption);
				if (Operators.CompareString(region.ID, _DefaultRegion, TextCompare: false) == 0)
				{
					_SelectedNode = regionNode;
				}
			}
		}

		/// <summary>
		/// Returns the first State of the first PriceRegionDefinitionPriceRegion in Items, or null
		/// when Items holds none; First throws if that State array is empty.
		/// </summary>
		private PriceRegionDefinitionPriceRegionState GetState(PriceRegionDefinition _Data)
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
		/// PriceRegion is set only when a node is selected. The node's Name is the ID that was
		/// passed to Nodes.Add.
		/// </summary>
		private void Button1_Click(object sender, EventArgs e)
		{
			if (!Information.IsNothing(TreeView1.SelectedNode))
			{
				PriceRegion = TreeView1.SelectedNode.Name;
			}
			DialogResult = DialogResult.OK;
		}

		private void Button2_Click(object sender, EventArgs e)
		{
			DialogResult = DialogResult.Cancel;
		}
	}
}
