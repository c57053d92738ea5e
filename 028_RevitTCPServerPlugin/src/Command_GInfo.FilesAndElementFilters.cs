/*
 * Handles document open and close requests and element queries for the command served over TCP.
 * The file methods read the target path from RevitTCPServerPlugin.command and search the
 * application's open documents for it. They then act through the Revit API or through window
 * automation, and report the outcome with SendMessageToClient. Most paths end by clearing the
 * shared isBusy flag; the hidden variants also set isCompleted and clear command. The view and
 * element methods build FilteredElementCollector queries over a document, then narrow the results
 * in loops by element class, nesting, category or a level parameter compared to a level id, and
 * the last method turns elements, and optionally the project, into GInfoCADObject results.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using Autodesk.Revit.Attributes;
using System.Diagnostics;
using Autodesk.Revit.DB.Structure;
using System.Windows.Threading;
using System.Net.Sockets;
using System.IO;
using System.Windows.Automation;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.Electrical;
using System.Security.Policy;

using RevitObjects;

namespace RevitTCPServerPlugin
{
	public partial class Command_GInfo : IExternalCommand
	{
		#region Methods
		#region Documents methods
		/// <summary>
		/// Closes the document whose PathName equals command.filePath exactly, a case-sensitive
		/// comparison. If that document is also the active UI document, Document.Close is not
		/// called: the UI automation close is run and an Error message says the file was not
		/// closed. Otherwise Document.Close is called with saveBeforeClosing, and its boolean
		/// result picks the Ready or Error message. A path not found among the open documents gives
		/// an Error message.
		/// </summary>
		private void CloseFile(UIApplication app, bool saveBeforeClosing)
		{
			Document documentReference = null;

			// Set when a matching document is also the active one; it decides between the UI
			// automation path and Document.Close.
			bool resultClose = false;
			foreach (Document doc in app.Application.Documents)
			{
				if (doc.PathName == RevitTCPServerPlugin.command.filePath)
				{
					documentReference = doc;

					// ActiveUIDocument is null when no document is shown, so it is checked before
					// its Document is read.
					if (app.ActiveUIDocument != null && app.ActiveUIDocument.Document.PathName == documentReference.PathName) { resultClose = true; }
				}
			}

			if (documentReference != null)
			{
				if (resultClose)
				{
					RevitTCPServerPlugin.CloseFileViaUIAutomation(saveBeforeClosing);

					// Uses the requested path in the message, and falls back to the document's own
					// PathName when command or its filePath is null at this point.
					if (RevitTCPServerPlugin.command != null && RevitTCPServerPlugin.command.filePath != null)
						RevitTCPServerPlugin.SendMessageToClient("File " + RevitTCPServerPlugin.command.filePath + " has not been closed because it is the active drawing.", MessageLevel.Error);
					else
						RevitTCPServerPlugin.SendMessageToClient("File " + documentReference.PathName + " has not been closed because it is the active drawing.", MessageLevel.Error);
				}
				else
				{
					// The boolean result of Document.Close selects the Ready or Error message
					// below.
					bool result = documentReference.Close(saveBeforeClosing);
					if (result)
					{
						RevitTCPServerPlugin.SendMessageToClient("File " + documentReference.PathName + " has been closed.", MessageLevel.Ready);
					}
					else
					{
						RevitTCPServerPlugin.SendMessageToClient("File " + RevitTCPServerPlugin.command.filePath + " could not be closed because it is the active document.", MessageLevel.Error);
					}
				}
			}
			else
			{
				RevitTCPServerPlugin.SendMessageToClient("File " + RevitTCPServerPlugin.command.filePath + " has not been closed because it was not opened.", MessageLevel.Error);
			}

			// Reached after every branch above, including the error ones, so isBusy is always
			// cleared here.
			RevitTCPServerPlugin.isBusy = false;
		}

		/// <summary>
		/// Now it is not being used. Working alternative with the method CloseFileHidden
		/// </summary>
		private void CloseFileViaUIAutomation(bool saveBeforeClosing)
		{
			// Looks for a top-level window whose class and title are both AdApplicationButton and
			// clicks it by sending a left button down message, then an up message. After a 300 ms
			// pause it walks the UI Automation tree of the main window. It goes to the child with
			// AutomationId Id_ApplicationMenuWindow, then to that element's child
			// mFirstLevelMenuList, and shows the name of that element in a message box. Nothing
			// happens if the button window is not found.
			IntPtr applicationButton = FindWindowEx(IntPtr.Zero, IntPtr.Zero, "AdApplicationButton", "AdApplicationButton");
			if (applicationButton != IntPtr.Zero)
			{
				SendMessage(applicationButton, WM_LBUTTONDOWN, IntPtr.Zero, IntPtr.Zero);
				SendMessage(applicationButton, WM_LBUTTONUP, IntPtr.Zero, IntPtr.Zero);

				WindowHandle inWindow = new WindowHandle(RevitTCPServerPlugin.GetMainWindowHandle(m_revit));

				// Gives the application menu time to open before its automation elements are
				// searched; the wait blocks the calling thread.
				System.Threading.Thread.Sleep(300);

				if (inWindow != null)
				{
					AutomationElement aeRvtWindow = AutomationElement.FromHandle(inWindow.Handle);

					PropertyCondition idCondition = new PropertyCondition(AutomationElement.AutomationIdProperty, "Id_ApplicationMenuWindow");
					AutomationElement menu = aeRvtWindow.FindFirst(TreeScope.Children, idCondition);

					PropertyCondition subMenuCondition = new PropertyCondition(AutomationElement.AutomationIdProperty, "mFirstLevelMenuList");
					AutomationElement subMenus = menu.FindFirst(TreeScope.Children, subMenuCondition);

					System.Windows.MessageBox.Show(subMenus.Current.Name);
				}
			}
		}

		/// <summary>
		/// Closes an open document whose path matches command.filePath ignoring case, without
		/// saving, whether or not it has a view. When several documents match, the last one found
		/// is the one closed. A close exception is logged and reported as Error. A path that is not
		/// open is reported as Ready, not as an error. The method then marks the command completed,
		/// clears it and clears isBusy.
		/// </summary>
		private void CloseFileHidden(UIApplication app)
		{
			FileInfo fileInfo = new FileInfo(RevitTCPServerPlugin.command.filePath);

			// A missing file returns early; SendMessageToClient clears the busy, completed and command state.
			if (!fileInfo.Exists)
			{
				RevitTCPServerPlugin.SendMessageToClient("File " + fileInfo.FullName + " does not exist.", MessageLevel.Fatal);
				return;
			}

			bool isDocumentOpenedInRevit = RevitTCPServerPlugin.documentIsAlreadyOpenedInRevit(RevitTCPServerPlugin.command.filePath);

			Document documentReference = null;
			foreach(Document doc in app.Application.Documents)
			{
				// ToUpper on both sides makes the match case-insensitive, so Model.rvt and
				// MODEL.RVT count as the same file.
				if(doc.PathName.ToUpper() == RevitTCPServerPlugin.command.filePath.ToUpper())
				{
					documentReference = doc;
				}
			}

			if(documentReference != null)
			{
				try
				{
					// Passing false closes the document without saving its changes.
					bool result = documentReference.Close(false);
				}
				catch (Exception ex)
				{
					RevitTCPServerPlugin.Log("Error", ex);
					RevitTCPServerPlugin.SendMessageToClient("File " + RevitTCPServerPlugin.command.filePath + "  could not be closed hidden.", MessageLevel.Error);
				}
			}
			else
			{
				RevitTCPServerPlugin.SendMessageToClient("File " + RevitTCPServerPlugin.command.filePath + "  is not opened yet, so it cannot be closed.", MessageLevel.Ready);
			}
			
			RevitTCPServerPlugin.isCompleted = true;
			RevitTCPServerPlugin.command = null;
			RevitTCPServerPlugin.isBusy = false;
		}

		/// <summary>
		/// Opens command.filePath with Application.OpenDocumentFile, which loads the document
		/// without showing it in the UI. A match among the open documents (case-insensitive) that
		/// has no ActiveView, while documentIsAlreadyOpenedInRevit returns false, counts as already
		/// open hidden and is only reported. Otherwise, when that helper returns true, each
		/// matching document is closed first: one without an active view with Document.Close(true),
		/// which saves it, and one with a view through the UI automation helper. The file is then
		/// opened again.
		/// </summary>
		private void OpenFileHidden(UIApplication app)
		{
			FileInfo fileInfo = new FileInfo(RevitTCPServerPlugin.command.filePath);

			if (!fileInfo.Exists)
			{
				RevitTCPServerPlugin.SendMessageToClient("File " + fileInfo.FullName + " does not exist.", MessageLevel.Fatal);
				return;
			}

			// Turned on for the whole open sequence and turned off at the end, after any close and
			// reopen; an exception from OpenDocumentFile is caught, so it is still turned off.
			RevitTCPServerPlugin.errorCloserIsActive = true;
			bool result = false;
			// Read once, before any document is closed; the branches below use this value and do
			// not check again.
			bool isDocumentOpenedInRevit = RevitTCPServerPlugin.documentIsAlreadyOpenedInRevit(RevitTCPServerPlugin.command.filePath);

			bool docExistInList = false;
			foreach (Document doc in app.Application.Documents)
			{
				if (doc.PathName.ToUpper() == RevitTCPServerPlugin.command.filePath.ToUpper())
				{
					docExistInList = true;
					// Example: one match with ActiveView null and the helper returning false sets
					// result to true. The same match with the helper returning true, or any match
					// that has a view, sets it to false. With several matches the last one
					// decides.
					if (doc.ActiveView == null)
					{
						result = (!isDocumentOpenedInRevit) ? true : false;
					}
					else
					{
						result = false;
					}
				}
			}

			if (result == true)
			{
				RevitTCPServerPlugin.SendMessageToClient("File " + RevitTCPServerPlugin.command.filePath + "  is already opened hidden.", MessageLevel.Ready);
			}
			else
			{
				// When the helper returns false but a match with a view exists, nothing is closed
				// here and the file is still opened below.
				if(isDocumentOpenedInRevit)
				{
					// Iterates over a list copy because closing a document removes it from
					// app.Application.Documents while the loop runs.
					foreach (Document doc in app.Application.Documents.Cast<Document>().ToList())
					{
						if (doc.PathName.ToUpper() == RevitTCPServerPlugin.command.filePath.ToUpper())
						{
							if (doc.ActiveView == null)
							{
								doc.Close(true);
							}
							else
							{
								RevitTCPServerPlugin.CloseFileViaUIAutomation(true);
							}
						}
					}
				}

				try
				{
					// An exception from the open is logged and reported as Error, and the method
					// still goes on to the completion steps below.
					app.Application.OpenDocumentFile(fileInfo.FullName);

					RevitTCPServerPlugin.SendMessageToClient("File " + fileInfo.FullName + " has been opened successfully in hidden mode.", MessageLevel.Ready);
				}
				catch (Exception ex)
				{
					RevitTCPServerPlugin.Log("Error", ex);
					RevitTCPServerPlugin.SendMessageToClient("File " + fileInfo.FullName + " could not be opened in hidden mode.", MessageLevel.Error);
				}
				// Completion and the cleared command are set here too; when the file is already
				// open hidden, SendMessageToClient sets them.
				RevitTCPServerPlugin.isCompleted = true;
				RevitTCPServerPlugin.command = null;

				RevitTCPServerPlugin.isBusy = false;
			}

			RevitTCPServerPlugin.errorCloserIsActive = false;
		}

		/// <summary>
		/// Opens command.filePath in the UI and makes it the active document with
		/// OpenAndActivateDocument. The check for an already open document compares PathName
		/// exactly, so a path that differs only in case is not seen as open and goes on to the open
		/// call. A missing file is reported as Fatal, and an open exception is logged and reported
		/// as Error. isBusy is cleared at the end of every branch.
		/// </summary>
		private void OpenFile(UIApplication app)
		{
			bool isAlreadyOpened = false;
			foreach (Document doc in app.Application.Documents)
			{
				if (doc.PathName == RevitTCPServerPlugin.command.filePath)
				{
					isAlreadyOpened = true;
				}
			}

			if (!isAlreadyOpened)
			{
				FileInfo fileInfo = new FileInfo(RevitTCPServerPlugin.command.filePath);

				if (fileInfo.Exists)
				{
					try
					{
						app.OpenAndActivateDocument(fileInfo.FullName);
						RevitTCPServerPlugin.SendMessageToClient("File " + fileInfo.FullName + " has been opened successfully.", MessageLevel.Ready);
					}
					catch (Exception ex)
					{
						RevitTCPServerPlugin.Log("Error", ex);
						RevitTCPServerPlugin.SendMessageToClient("File " + fileInfo.FullName + " could not be opened.", MessageLevel.Error);
					}
				}
				else
				{
					RevitTCPServerPlugin.SendMessageToClient("File " + fileInfo.FullName + " does not exist.", MessageLevel.Fatal);
				}
			}
			else
			{
				RevitTCPServerPlugin.SendMessageToClient("File " + RevitTCPServerPlugin.command.filePath + " is already opened.", MessageLevel.Ready);
			}

			RevitTCPServerPlugin.isBusy = false;
		}

		#endregion

		#region Views methods

		/// <summary>
		/// Method for getting a ViewPlan fullfilling specific conditions.
		/// To be used with Rooms.
		/// </summary>
		/// <param name="availableViewPlans">
		/// A reference pointer to a list of ViewPlans (containing one ViewPlan per storey),
		/// containing all the ViewPlans contained in the currently active Revit document.
		/// The method does not touch the list, but requires the argument to be passed by reference,
		/// since otherwise, it would create a copy of the argument (which would be slow and ineffective).
		/// </param>
		/// <param name="room">
		/// The Room whose level is looked up.
		/// </param>
		/// <returns>
		/// Returns ViewPlan fulfilling input requirements (see above).
		/// </returns>
		private ViewPlan GetViewPlanByRoom(ref List<ViewPlan> availableViewPlans, Room room)
		{
			// Find the level of the Room (see following code).
			Level spaceLevel = RevitTCPServerPlugin.GetLevel(room);

			// Returns the first FloorPlan view in availableViewPlans whose GenLevel has the same
			// id as the room's level. It returns null when the room has no level or no plan
			// matches. Views without a GenLevel and other view types are skipped. Example: a room
			// on level id 311, with plans for levels 310 and 311, gets the 311 floor plan.
			if (spaceLevel != null)
			{
				// Loop through list of available ViewPlans, containing one view per level.
				foreach (ViewPlan op in availableViewPlans)
				{
					if (op.GenLevel != null && spaceLevel != null && op.GenLevel.Id.IntegerValue == spaceLevel.Id.IntegerValue && op.ViewType == ViewType.FloorPlan)
					{
						return op;
					}
				}
			}

			return null;
		}

		/// <summary>
		/// Looks up the built-in raster images category in the document settings and passes it to
		/// the plugin's SetVisibility helper with true. If the lookup returns null, the view is
		/// left unchanged.
		/// </summary>
		private void SetVisibility(Document document, View view)
		{
			// Make the category visible in the view.
			Category space3DCategory = document.Settings.Categories.get_Item(BuiltInCategory.OST_RasterImages);

			if (space3DCategory != null)
			{
				RevitTCPServerPlugin.SetVisibility(view, space3DCategory, true);
  			}
		}

		/// <summary>
		/// Collects every ViewPlan element of the active UI document, in collector order, so
		/// ActiveUIDocument must be non-null when this is called.
		/// </summary>
		public static List<ViewPlan> GetViewPlans(UIApplication app)
		{
			Document document = app.ActiveUIDocument.Document;
			List<ViewPlan> viewPlans = new List<ViewPlan>();

			FilteredElementCollector collector = new FilteredElementCollector(document);
			ICollection<Element> collection = collector.OfClass(typeof(ViewPlan)).ToElements();

			foreach (Element element in collection)
			{
				if (element is ViewPlan)
				{
					ViewPlan viewPlan = element as ViewPlan;
					if (viewPlan != null)
					{
						viewPlans.Add(viewPlan);
					}
				}
			}

			return viewPlans;
		}
		#endregion

		#region Physical elements
		/// <summary>
		/// Scans for physical elements that have an Equipment category in Revit,
		/// that are not Types,
		/// that are not Windows or Doors.
		/// </summary>
		public List<Element> GetElementsNotTypesNotWindowsOrDoors(Document document, string paramName)
		{
			// Builds the candidates from non-type FamilyInstance elements and leaves out door and
			// window instances, mullions and panels. Only top-level instances are kept, so nested
			// family instances are not returned. The surviving list is passed to
			// SplitEquipmentListBySpecialParameter with paramName, and the list that call fills
			// through its out parameter is what this method returns.
			List<Element> elements = new List<Element>();

			// Separate collectors are needed because filter calls on a FilteredElementCollector
			// narrow that same collector, so reusing one would combine filters that must stay
			// apart.
			FilteredElementCollector firstFilter = new FilteredElementCollector(document);
			FilteredElementCollector secondFilter = new FilteredElementCollector(document);
			FilteredElementCollector windowsFilter = new FilteredElementCollector(document);
			FilteredElementCollector doorsFilter = new FilteredElementCollector(document);
			FilteredElementCollector collector = new FilteredElementCollector(document);

			// Ids of non-type elements in the Doors or Windows category: the door and window
			// collectors are united, then intersected with the non-type collector.
			ICollection<ElementId> excludedIds = collector.WhereElementIsNotElementType()
														  .IntersectWith(doorsFilter.OfCategory(BuiltInCategory.OST_Doors)
																					.UnionWith(windowsFilter.OfCategory(BuiltInCategory.OST_Windows))).ToElementIds();

			FilteredElementCollector instancesFilter = firstFilter.WhereElementIsNotElementType()
																  .IntersectWith(secondFilter.OfClass(typeof(FamilyInstance)));
			// Excluding is applied only when at least one door or window id exists; with none, the
			// instance filter is used as it is.
			if (excludedIds.Count > 0)
				instancesFilter = instancesFilter.Excluding(excludedIds);

			ICollection<Element> collection = instancesFilter.ToElements();

			foreach (Element element in collection)
			{
				if (!(element is Mullion) && !(element is Panel))
				{
					if (element is FamilyInstance)
					{
						FamilyInstance element_FamilyInstance = element as FamilyInstance;

						// SuperComponent is set for an instance nested inside another family
						// instance, so this keeps only the outer instances.
						if (element_FamilyInstance.SuperComponent == null)
						{
							elements.Add(element);
						}
					}
				}
			}

			List<Element> paramCheckedElements = new List<Element>();
			List<Element> elementsNotSharingBRIUParam = SplitEquipmentListBySpecialParameter(paramName, elements, out paramCheckedElements);

			return paramCheckedElements;
		}

		/// <summary>
		/// Returns door instances followed by window instances. Each category is gathered by
		/// GetElementsByTypeNotSymbols, and only elements that are FamilyInstance objects are kept.
		/// </summary>
		public List<FamilyInstance> GetWindowsAndDoors(Document document)
		{
			List<FamilyInstance> output = new List<FamilyInstance>();

			List<Element> unorderedOutput = new List<Element>();
			
			//Get Doors and Windows
			List<Element> doors = GetElementsByTypeNotSymbols(document, BuiltInCategory.OST_Doors);
			List<Element> windows = GetElementsByTypeNotSymbols(document, BuiltInCategory.OST_Windows);

			unorderedOutput.AddRange(doors);
			unorderedOutput.AddRange(windows);


			foreach (Element element in unorderedOutput)
			{
				if (element is FamilyInstance)
				{
					output.Add(element as FamilyInstance);
				}
			}

			return output;
		}

		/// <summary>
		/// Scans for physical elements that have an Equipment category in Revit,
		/// that are not Types,
		/// that are not Windows or Doors.
		/// </summary>
		public List<Element> GetElementsNotTypesNotWindowsOrDoors(Document document, int levelIDValue)
		{
			// Same candidate rules as the overload taking a parameter name, but doors and windows
			// are removed by comparing each element's category id, and elements with a null
			// category are dropped. A levelIDValue of -10 turns level filtering off. Any other
			// value keeps only elements whose FAMILY_LEVEL_PARAM holds a valid level id equal to
			// it. Example: with levelIDValue 311, an element on level 311 is kept, while one on
			// level 312 or one lacking the parameter is dropped. No parameter split is applied.
			List<Element> elements = new List<Element>();

			FilteredElementCollector firstFilter = new FilteredElementCollector(document);
			FilteredElementCollector secondFilter = new FilteredElementCollector(document);
			FilteredElementCollector windowsFilter = new FilteredElementCollector(document);
			FilteredElementCollector doorsFilter = new FilteredElementCollector(document);
			FilteredElementCollector collector = new FilteredElementCollector(document);

			ICollection<Element> collection = firstFilter.WhereElementIsNotElementType()
															.IntersectWith(secondFilter.OfClass(typeof(FamilyInstance)))
															.ToElements();

			foreach (Element element in collection)
			{
				if (!(element is Mullion) && !(element is Panel))
				{
					if (element is FamilyInstance)
					{
						FamilyInstance element_FamilyInstance = element as FamilyInstance;

						if (element_FamilyInstance.Category != null)
						{
							// BuiltInCategory values are cast to int and compared with
							// Category.Id.IntegerValue to recognise doors and windows.
							if (element_FamilyInstance.Category.Id.IntegerValue != (int)BuiltInCategory.OST_Doors && element_FamilyInstance.Category.Id.IntegerValue != (int)BuiltInCategory.OST_Windows)
							{
								if (element_FamilyInstance.SuperComponent == null)
								{
									if (levelIDValue == -10)
									{
										elements.Add(element);
									}
									else
									{
										Parameter elementLevelParam = element.get_Parameter(BuiltInParameter.FAMILY_LEVEL_PARAM); 
										if (elementLevelParam != null)
										{
											ElementId elementLevel = elementLevelParam.AsElementId();
											// An element whose level parameter holds
											// InvalidElementId is dropped rather than compared.
											if (elementLevel != null && elementLevel != ElementId.InvalidElementId)
											{
												if (elementLevel.IntegerValue == levelIDValue)
												{
													elements.Add(element);
												}
											}
										}
									}
								}
							}
						}
					}
				}
			}

			return elements;
		}

		/// <summary>
		/// Works like the integer overload, but the level comes as a Level object and there is no
		/// -10 option: every returned element has a FAMILY_LEVEL_PARAM equal to level.Id. Doors and
		/// windows are removed with the same id exclusion as the paramName overload, applied only
		/// when such ids exist. Mullions, panels, nested instances and elements without a valid
		/// level are left out.
		/// </summary>
		public List<Element> GetElementsNotTypesNotWindowsOrDoors(Document document, Level level)
		{
			List<Element> elements = new List<Element>();

			FilteredElementCollector firstFilter = new FilteredElementCollector(document);
			FilteredElementCollector secondFilter = new FilteredElementCollector(document);
			FilteredElementCollector windowsFilter = new FilteredElementCollector(document);
			FilteredElementCollector doorsFilter = new FilteredElementCollector(document);
			FilteredElementCollector collector = new FilteredElementCollector(document);

			ICollection<ElementId> idCollection = collector.WhereElementIsNotElementType()
														   .IntersectWith(doorsFilter.OfCategory(BuiltInCategory.OST_Doors)
																					 .UnionWith(windowsFilter.OfCategory(BuiltInCategory.OST_Windows))).ToElementIds();

			ICollection<Element> collection = null;

			if(idCollection.Count > 0)
				collection = firstFilter.WhereElementIsNotElementType()
																.IntersectWith(secondFilter.OfClass(typeof(FamilyInstance)))
																.Excluding(idCollection)
																.ToElements();
			else
				collection = firstFilter.WhereElementIsNotElementType()
										.IntersectWith(secondFilter.OfClass(typeof(FamilyInstance)))
										.ToElements();

			foreach (Element element in collection)
			{
				if (!(element is Mullion) && !(element is Panel))
				{
					if (element is FamilyInstance)
					{
						FamilyInstance element_FamilyInstance = element as FamilyInstance;

						if (element_FamilyInstance.SuperComponent == null)
						{
							Parameter elementLevelParam = element.get_Parameter(BuiltInParameter.FAMILY_LEVEL_PARAM);
							if (elementLevelParam != null)
							{
								ElementId elementLevel = elementLevelParam.AsElementId();
								if (elementLevel != null && elementLevel != ElementId.InvalidElementId)
								{
									if (elementLevel.IntegerValue == level.Id.IntegerValue)
									{
										elements.Add(element);
									}
								}
							}
						}
					}
				}
			}

			return elements;
		}

		/// <summary>
		/// Scans for physical elements that have an Equipment category in Revit,
		/// that are not Types.
		/// </summary>
		public List<Element> GetElementsNotTypes(Document document)
		{
			// Returns every non-type element of the Electrical Equipment category. The status text
			// is updated once per element, for example Testing 3 of 10 Elements, with the first
			// number running from 1 to the collection size.
			List<Element> elements = new List<Element>();
			

			FilteredElementCollector georgeCollector = new FilteredElementCollector(document);
			ICollection<Element> collection = georgeCollector.OfCategory(BuiltInCategory.OST_ElectricalEquipment).ToElements();

			int count = 0;
			foreach (Element el in collection)
			{
				count++;
				RevitTCPServerPlugin.SetStatusText(String.Format("Testing {0} of {1} Elements", count, collection.Count));
				// OfCategory alone returns both types and instances, so element types are filtered
				// out here.
				if (!(el is ElementType))
				{
					elements.Add(el);
				}
			}

			return elements;
		}

		/// <summary>
		/// Same as the electrical equipment version but for any built-in category the caller gives,
		/// with the same per-element status updates.
		/// </summary>
		public List<Element> GetElementsNotTypes(Document document, BuiltInCategory builtInCategory)
		{
			List<Element> elements = new List<Element>();

			FilteredElementCollector georgeCollector = new FilteredElementCollector(document);

			ICollection<Element> collection = georgeCollector.OfCategory(builtInCategory).ToElements();

			int count = 0;
			foreach (Element el in collection)
			{
				count++;
				RevitTCPServerPlugin.SetStatusText(String.Format("Testing {0} of {1} Elements", count, collection.Count));
				if (!(el is ElementType))
				{
					elements.Add(el);
				}
			}

			return elements;
		}

		/// <summary>
		/// Chooses which built-in parameter holds an element's level. Walls use their base
		/// constraint, and roofs, floors and stairs use their own base level parameters. Rooms,
		/// areas and MEP spaces use ROOM_LEVEL_ID, and every other category uses
		/// FAMILY_LEVEL_PARAM. The categories are distinct, so at most one of the checks below
		/// changes the default.
		/// </summary>
		public List<Element> GetElementsNotTypes(Document document, BuiltInCategory builtInCategory, int levelIDValue)
		{
			BuiltInParameter parameterToUse = BuiltInParameter.FAMILY_LEVEL_PARAM;

			if((int)builtInCategory == (int)BuiltInCategory.OST_Walls)
			{
				parameterToUse = BuiltInParameter.WALL_BASE_CONSTRAINT;
			}

			if ((int)builtInCategory == (int)BuiltInCategory.OST_Roofs)
			{
				parameterToUse = BuiltInParameter.ROOF_BASE_LEVEL_PARAM;
			}

			if ((int)builtInCategory == (int)BuiltInCategory.OST_Floors)
			{
				parameterToUse = BuiltInParameter.LEVEL_PARAM;
			}

			if ((int)builtInCategory == (int)BuiltInCategory.OST_Stairs)
			{
				parameterToUse = BuiltInParameter.STAIRS_BASE_LEVEL_PARAM;
			}

			if ((int)builtInCategory == (int)BuiltInCategory.OST_Rooms)
			{
				parameterToUse = BuiltInParameter.ROOM_LEVEL_ID;
			}

			if ((int)builtInCategory == (int)BuiltInCategory.OST_Areas)
			{
				parameterToUse = BuiltInParameter.ROOM_LEVEL_ID;
			}

			if ((int)builtInCategory == (int)BuiltInCategory.OST_MEPSpaces)
			{
				parameterToUse = BuiltInParameter.ROOM_LEVEL_ID;
			}

			List<Element> elements = new List<Element>();

			FilteredElementCollector georgeCollector = new FilteredElementCollector(document);

			ICollection<Element> collection = null;

			// An exception while collecting is logged and leaves collection null, so the method
			// then returns an empty list.
			try { collection = georgeCollector.OfCategory(builtInCategory).ToElements(); }
			catch (Exception ex)
			{
				RevitTCPServerPlugin.Log("Error", ex);
			}

			if (collection != null)
				foreach (Element el in collection)
				{
					if (!(el is ElementType))
					{
						// -10 keeps every non-type element of the category; otherwise the chosen
						// parameter's element id must equal levelIDValue. Example: with OST_Walls
						// and 311, a wall whose base constraint is level 311 is kept. There is no
						// InvalidElementId check here, so an unset level, whose IntegerValue is
						// -1, matches only when -1 is passed.
						if (levelIDValue == -10)
						{
							elements.Add(el);
						}
						else
						{
							Parameter elementLevelParam = el.get_Parameter(parameterToUse);
							if (elementLevelParam != null)
							{
								ElementId elementLevel = elementLevelParam.AsElementId();
								if (elementLevel != null)
								{
									if (elementLevel.IntegerValue == levelIDValue)
									{
										elements.Add(el);
									}
								}
							}
						}
					}
				}

			return elements;
		}

		/// <summary>
		/// Returns non-type elements of the given category whose class derives from Instance.
		/// OfCategory and OfClass both apply to the second collector, which is then intersected
		/// with the non-type collector; the loop only copies the results into a List.
		/// </summary>
		public List<Element> GetLinkedInstances(Document document, BuiltInCategory builtInCategory)
		{
			List<Element> elements = new List<Element>();

			FilteredElementCollector firstFilter = new FilteredElementCollector(document);
			FilteredElementCollector georgeCollector = new FilteredElementCollector(document);

			ICollection<Element> collection = firstFilter.WhereElementIsNotElementType()
														 .IntersectWith(georgeCollector.OfCategory(builtInCategory).OfClass(typeof(Instance))).ToElements();

			foreach (Element el in collection)
			{
				elements.Add(el);
			}

			return elements;
		}
		
		
		#endregion

		/// <summary>
		/// Converts each element of revitElements with GetGInfoCADObjectFromCustomRevitElement, in
		/// the set's iteration order, passing the shared customProps by reference every time. When
		/// appendProjectData is true, one more object, built from the active UI document with
		/// projectProps, is added last. Example: three elements with appendProjectData true give
		/// four objects, with the project one at index 3.
		/// </summary>
		private List<GInfoCADObject> GetGInfoCADObjectsFromCustomRevitElementsWithDefaultParams(UIApplication app, ElementSet revitElements, bool appendProjectData, bool addDefaultDesignOption)
		{
			List<GInfoCADObject> elements = new List<GInfoCADObject>();
			foreach (Element element in revitElements)
			{
				elements.Add(GetGInfoCADObjectFromCustomRevitElement(element, ref customProps));
			}

			if (appendProjectData)
			{
				elements.Add(GetGInfoCADObjectFromRevitElement(m_revit.ActiveUIDocument.Document, ref projectProps));
			}

			return elements;
		}
		#endregion
	}
}
