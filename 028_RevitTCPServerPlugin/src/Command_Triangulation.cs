/*
 * Counts the walls in the active document and the parts that divide them, inside a transaction
 * that is always rolled back, so the model ends unchanged. Walls without parts get parts created
 * where Revit allows it, and the document is regenerated before the parts are collected and
 * counted. The counts then appear in a message box. ListLinks reads a model's transmission data
 * and shows its Revit and CAD links in a TaskDialog.
 */
#region Namespaces
using System;
using System.Collections.Generic;
using System.Linq;
using System.Diagnostics;
using System.Windows;
using System.Windows.Forms;

using log4net;
using log4net.Config;
using log4net.Repository.Hierarchy;
using log4net.Appender;
using log4net.Layout;

using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Selection;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.Mechanical;
using Autodesk.Revit.DB.Electrical;
using Autodesk.Revit.DB.Events;
#endregion

namespace RevitTCPServerPlugin
{
	/// <summary>
	/// Manual transaction mode means the command has to open its own Transaction before changing
	/// the model; manual regeneration is why Regenerate is called explicitly.
	/// </summary>
	[TransactionAttribute(TransactionMode.Manual)]
	[RegenerationAttribute(RegenerationOption.Manual)]
	public class Command_Triangulation : IExternalCommand
	{
		private Autodesk.Revit.UI.UIApplication m_revit =null;
		private Document m_myDocument =null;

		/// <summary>
		/// A failure inside the transaction is caught by the inner catch, which rolls back and
		/// still returns Succeeded; only errors outside it reach the outer catch and return Failed.
		/// </summary>
		public Result Execute(ExternalCommandData revit, ref string message, ElementSet elements)
		{
			
			m_revit= revit.Application;
			m_myDocument= m_revit.ActiveUIDocument.Document;
			try
			{
				// Started here because CreateParts changes the document and needs an open
				// transaction.
				Transaction t= new Transaction(m_myDocument, "Parts");
				t.Start();
				try
				{
					int nbwalls=0;
					int nbparts=0;

					var walls =
					RevitTCPServerPlugin.GetElements<Autodesk.Revit.DB.Wall>(m_revit, m_myDocument, true);

					IList<ElementId> wallIdCollection = new List<ElementId>();
					foreach(Wall wallElement in walls)
					{
						nbwalls+=1;
						
						wallIdCollection.Add(wallElement.Id);

						// CreateParts takes a collection, so each wall is wrapped in a list of one
						// id.
						IList<ElementId> wallCollection = new List<ElementId>();
					    wallCollection.Add(wallElement.Id);

						// check if wall has parts
						if(!PartUtils.HasAssociatedParts(m_myDocument,wallElement.Id))
						{
							// create parts if possible
							if(PartUtils.IsValidForCreateParts(m_myDocument, new LinkElementId(wallElement.Id)))
								PartUtils.CreateParts(m_myDocument, wallCollection);
						}
					}
					// Regenerates the model so the newly created parts are up to date before they
					// are looked up below.
					m_myDocument.Regenerate();

					List<Element> AllParts= new List<Element>();
					// collect parts
					foreach(ElementId wallElementId in wallIdCollection)
					{
						// Example: 3 walls, one split into 4 parts with 1 excluded, gives nbwalls
						// 3 and nbparts 3; AllParts then holds those 3 parts plus the 2 undivided
						// walls.
						if(PartUtils.HasAssociatedParts(m_myDocument,wallElementId))
						{
							var partIds = PartUtils.GetAssociatedParts(m_myDocument, wallElementId, true, true);

							foreach (var pId in partIds) {
								Autodesk.Revit.DB.Part p = RevitTCPServerPlugin.GetElement(m_myDocument, pId) as Autodesk.Revit.DB.Part;
								// If the lookup does not yield a Part, p is null, so this check
								// throws and the inner catch rolls back.
								if(!p.Excluded) 
								{
									AllParts.Add(p as Element);
									nbparts+=1;
								}
							}
						}
						else
						{
							// object is not divided into parts
							AllParts.Add(RevitTCPServerPlugin.GetElement(m_myDocument, wallElementId));
						}
					}
					// Rolling back removes every part created above; the counts are local
					// variables, so they are still shown afterwards.
					t.RollBack();

					System.Windows.MessageBox.Show("Walls: "+nbwalls+", Parts: "+nbparts);

				}
				catch(Exception exw)
				{
					// Swallows the exception without a message, so the user sees neither the
					// counts nor an error.
					t.RollBack();
				}
				
				
				
				return Autodesk.Revit.UI.Result.Succeeded;

			}
			catch(Exception e)
			{
				// Shows the stack trace and the inner exception, for example when there is no
				// active document.
				System.Windows.Forms.MessageBox.Show(e.StackTrace + "\r\n" + e.InnerException, "Error", MessageBoxButtons.OK);
				return Autodesk.Revit.UI.Result.Failed;
			}
		}
		
		
		private void ListLinks(ModelPath location)
		{
			string path = Autodesk.Revit.DB.ModelPathUtils.ConvertModelPathToUserVisiblePath(location);
			string msg = string.Format("The document at '{0}' ", path);
			List<string> lines = null;

			// Returns null when the document has no transmission data, which leaves lines null.
			TransmissionData tData = TransmissionData.ReadTransmissionData(location);
			if (null == tData)
			{
				msg += "does not have any transmission data";
			}
			else
			{
				ICollection<ElementId> externalReferenceIds = tData.GetAllExternalFileReferenceIds();
				int count = externalReferenceIds.Count;
				msg += string.Format("has {0} external references", count);
				lines = new List<string>(count);

				foreach (ElementId refId in externalReferenceIds)
				{
					ExternalFileReference reference = tData.GetLastSavedReferenceData(refId);
					// Only Revit and CAD links are listed; other reference types still count
					// toward the total shown in the message.
					if (ExternalFileReferenceType.RevitLink == reference.ExternalFileReferenceType
					  || ExternalFileReferenceType.CADLink == reference.ExternalFileReferenceType)
					{
						ModelPath referencePath = reference.GetAbsolutePath();

						lines.Add(string.Format("{0} {1}",
						  reference.ExternalFileReferenceType,
						  Autodesk.Revit.DB.ModelPathUtils.ConvertModelPathToUserVisiblePath(referencePath)));
					}
				}
			}
			TaskDialog dlg = new TaskDialog("List Links");
			dlg.MainInstruction = msg;
			// Content is set only when there is at least one link; otherwise the dialog shows only
			// the main instruction.
			if (lines != null && 0 < lines.Count)
			{
				string s_paths = string.Join("  \r\n", lines.ToArray());
				dlg.MainContent = s_paths;
			}
			dlg.Show();
		}
	}
}
