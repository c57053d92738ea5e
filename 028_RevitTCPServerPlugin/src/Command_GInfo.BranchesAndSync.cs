/*
 * Turns Revit levels, single elements and requested element ids into GInfoCADObject records, and
 * answers client save requests. GetBranch(Level) builds a level record whose children come from
 * per-level collector queries (GetElementsByLevelAndType, GetRoomsByLevel, GetAreasByLevel). The
 * other GetBranch overloads each convert one element with its matching shared property list. Each
 * conversion is passed a shared property list such as roomProps or wallProps by ref, so every
 * record of a kind carries the same requested fields. The sync and save methods read the pending
 * command, write result, send client messages and reset the shared isBusy, isCompleted and command
 * state that the request loop relies on.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.UI;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using static RevitTCPServerPlugin.RevitTCPServerPlugin;

namespace RevitTCPServerPlugin
{
  public partial class Command_GInfo : IExternalCommand
  {
    /// <summary>
    /// Child order is fixed: windows, doors, equipment, rooms, areas, walls, roofs, floors, stairs.
    /// A converter result of null is dropped rather than stored as an empty child.
    /// </summary>
    private RevitObjects.GInfoCADObject GetBranch(UIApplication app, Level level)
    {
      Document doc = level.Document;
      // The level record is built first so the children can be attached to it at the end.
      RevitObjects.GInfoCADObject elem = GetGInfoCADObjectFromRevitElement(level, ref levelProps);
      List<RevitObjects.GInfoCADObject> childList = new List<RevitObjects.GInfoCADObject>();

      List<Element> windows = GetElementsByLevelAndType(doc, level, BuiltInCategory.OST_Windows);
      foreach (Element window in windows)
      {
        FamilyInstance fInst = window as FamilyInstance;
        // The bool argument picks the window form of the converter (true) or the door form
        // (false); the door loop below passes false.
        RevitObjects.GInfoCADObject newElem = GetGInfoCADObjectFromRevitElement(fInst, true, ref windowProps);
        if (newElem != null)
        {
          childList.Add(newElem);
        }
      }

      List<Element> doors = GetElementsByLevelAndType(doc, level, BuiltInCategory.OST_Doors);
      foreach (Element door in doors)
      {
        FamilyInstance fInst = door as FamilyInstance;
        RevitObjects.GInfoCADObject newElem = GetGInfoCADObjectFromRevitElement(fInst, false, ref doorProps);
        if (newElem != null)
        {
          childList.Add(newElem);
        }
      }

      // The equipment query is expected to exclude door and window instances, which were collected
      // above, so each opening is converted once.
      List<Element> equipment = GetElementsNotTypesNotWindowsOrDoors(doc, level);
      foreach (Element equipmentItem in equipment)
      {
        FamilyInstance fInst = equipmentItem as FamilyInstance;
        RevitObjects.GInfoCADObject newElem = GetGInfoCADObjectFromRevitElement(app, fInst, ref furnitureProps);
        if (newElem != null)
        {
          childList.Add(newElem);
        }
      }

      List<Element> rooms = GetRoomsByLevel(doc, level);
      foreach (Element element in rooms)
      {
        // Rooms and areas are cast and skipped when the cast yields null, so only real Room and
        // Area objects reach their converters.
        Room room = element as Room;
        if (room != null)
        {
          RevitObjects.GInfoCADObject newElem = GetGInfoCADObjectFromRevitElement(room, ref roomProps);
          if (newElem != null)
          {
            childList.Add(newElem);
          }
        }
      }

      List<Element> areas = GetAreasByLevel(doc, level);
      foreach (Element element in areas)
      {
        Area area = element as Area;
        if (area != null)
        {
          RevitObjects.GInfoCADObject newElem = GetGInfoCADObjectFromRevitElement(area, ref areaProps);
          if (newElem != null)
          {
            childList.Add(newElem);
          }
        }
      }


      List<Element> walls = GetElementsByLevelAndType(doc, level, BuiltInCategory.OST_Walls);
      foreach (Element wallItem in walls)
      {
        Wall wall = wallItem as Wall;
        RevitObjects.GInfoCADObject newElem = GetGInfoCADObjectFromRevitElement(wall, ref wallProps);
        if (newElem != null)
        {
          childList.Add(newElem);
        }
      }
    


     List<Element> roofs = GetElementsByLevelAndType(doc, level, BuiltInCategory.OST_Roofs);
      foreach (Element roofItem in roofs)
      {
        RoofBase roof = roofItem as RoofBase;
        RevitObjects.GInfoCADObject newElem = GetGInfoCADObjectFromRevitElement(roof, ref roofProps);
        if (newElem != null)
        {
          childList.Add(newElem);
        }
      }

      List<Element> floors = GetElementsByLevelAndType(doc, level, BuiltInCategory.OST_Floors);
      foreach (Element floorItem in floors)
      {
        Floor floor = floorItem as Floor;
        RevitObjects.GInfoCADObject newElem = GetGInfoCADObjectFromRevitElement(floor, ref floorProps);
        if (newElem != null)
        {
          childList.Add(newElem);
        }
      }

      List<Element> stairs = GetElementsByLevelAndType(doc, level, BuiltInCategory.OST_Stairs);
      foreach (Element element in stairs)
      {
        RevitObjects.GInfoCADObject newElem = GetGInfoCADObjectFromRevitElement(element, ref stairsProps);
        if (newElem != null)
        {
          childList.Add(newElem);
        }
      }

      // With no children the children field keeps whatever the converter set, rather than getting
      // an empty array. The array allocated first is replaced by ToArray.
      if (childList.Count > 0)
      {
        elem.children = new RevitObjects.GInfoCADObject[childList.Count];
        elem.children = childList.ToArray();

      }


      return elem;
    }


    private RevitObjects.GInfoCADObject GetBranch(DesignOption element)
    {
      RevitObjects.GInfoCADObject elem = GetGInfoCADObjectFromRevitElement(element, ref designOptionProps);
      return elem;
    }



    private RevitObjects.GInfoCADObject GetBranch(Phase element)
    {
      RevitObjects.GInfoCADObject elem = GetGInfoCADObjectFromRevitElement(element, ref phaseProps);

      return elem;
    }

    private RevitObjects.GInfoCADObject GetBranch(Element stairElem)
    {
      RevitObjects.GInfoCADObject elem = GetGInfoCADObjectFromRevitElement(stairElem, ref stairsProps);
      return elem;
    }

    
  private RevitObjects.GInfoCADObject GetBranch(Room room)
    {
      Document doc = room.Document;
      RevitObjects.GInfoCADObject elem = GetGInfoCADObjectFromRevitElement(room, ref roomProps);
      return elem;
    }

    private RevitObjects.GInfoCADObject GetBranch(Area area)
    {
      Document doc = area.Document;
      RevitObjects.GInfoCADObject elem = GetGInfoCADObjectFromRevitElement(area, ref areaProps);
      return elem;
    }

    private RevitObjects.GInfoCADObject GetBranch(Wall wall)
    {
      Document doc = wall.Document;
      RevitObjects.GInfoCADObject wallElem = GetGInfoCADObjectFromRevitElement(wall, ref wallProps);
      return wallElem;
    }

    private RevitObjects.GInfoCADObject GetBranch(RoofBase roof)
    {
      Document doc = roof.Document;
      RevitObjects.GInfoCADObject roofElem = GetGInfoCADObjectFromRevitElement(roof, ref roofProps);
      return roofElem;
    }


    private RevitObjects.GInfoCADObject GetBranch(Floor floor)
    {
      Document doc = floor.Document;
      RevitObjects.GInfoCADObject floorElem = GetGInfoCADObjectFromRevitElement(floor, ref floorProps);
      return floorElem;
    }

    private RevitObjects.GInfoCADObject GetBranch(UIApplication app, FamilyInstance element)
    {
      RevitObjects.GInfoCADObject elem = GetGInfoCADObjectFromRevitElement(app, element, ref furnitureProps);
      return elem;
    }

    /// <summary>
    /// The element's category decides the converter: a door goes through the door form with
    /// doorProps, a window through the window form with windowProps, and any other category through
    /// the furniture converter with furnitureProps.
    /// </summary>
    private RevitObjects.GInfoCADObject GetBranch(UIApplication app, FamilyInstance famInst, bool isWindow)
    {
      if ((famInst.Category.Id.IntegerValue == (int)BuiltInCategory.OST_Doors) || (famInst.Category.Id.IntegerValue == (int)BuiltInCategory.OST_Windows))
      {
        if (famInst.Category.Id.IntegerValue == (int)BuiltInCategory.OST_Doors)
        {
          RevitObjects.GInfoCADObject doorElem = GetGInfoCADObjectFromRevitElement(famInst, false, ref doorProps);
          return doorElem;
        }
        else
        if (famInst.Category.Id.IntegerValue == (int)BuiltInCategory.OST_Windows)
        {
          RevitObjects.GInfoCADObject windowElem = GetGInfoCADObjectFromRevitElement(famInst, true, ref windowProps);
          return windowElem;
        }
      }
      else
      {
        RevitObjects.GInfoCADObject equipmentElem = GetGInfoCADObjectFromRevitElement(app, famInst, ref furnitureProps);
        return equipmentElem;
      }

      return null;

    }

    /// <summary>
    /// FFF prints fractional seconds with trailing zeros dropped, so a time of 14:05:09.120 ends in
    /// "140509 - 12", and one with no milliseconds ends in "140509 - ".
    /// </summary>
    private String Get_GID_Linkktime(DateTime dt)
    {
      return String.Format("{0:yyyyMMdd - HHmmss - FFF}", dt);
    }

    /// <summary>
    /// True when upper-casing changes the name, i.e. it contains a lower-case letter: "Height"
    /// gives true, while "HEIGHT" or "123" give false.
    /// </summary>
    private bool paramIsUserDefined(string paramName)
    {
      return !paramName.ToUpper().Equals(paramName);
    }

    private string GetNameWithoutUmlauts(string text)
    {
      // Upper-cases first so the umlaut replacements only need upper-case forms. Upper-casing
      // leaves ß unchanged, which is why it is replaced explicitly: "Größe Tür" becomes
      // "GRÖßETÜR", then "GROESSETUER".
      return text.ToUpper().Replace(" ", "").Replace("ß", "SS").Replace("Ä", "AE").Replace("Ö", "OE").Replace("Ü", "UE");
    }

    private string getLetterByLevel(int level)
    {
      // Level 2 maps to index 0 and level 3 to index 1. A level below 2 gives a negative index,
      // and the indexer then throws.
      return letterstring[level - 2].ToString();
    }

    /// <summary>
    /// An opening belongs to the room it leads into. The from-room is consulted only when the
    /// opening has no to-room, so an opening from room B into room A is listed for A only.
    /// </summary>
    private List<Element> GetElementsByToRoom(Document doc, Room room, ref List<FamilyInstance> openings, ref List<Phase> phases)
    {
      List<Element> lstElements = new List<Element>();

      foreach (FamilyInstance opening in openings)
      {
        Room toRoom = GetToRoom(opening, phases);
        Room fromRoom = GetFromRoom(opening, phases);

        if (toRoom != null)
        {
          if (toRoom.Id.IntegerValue == room.Id.IntegerValue)
          {
            lstElements.Add(opening);
          }
        }
        else
        {
          if (fromRoom != null)
          {
            if (fromRoom.Id.IntegerValue == room.Id.IntegerValue)
            {
              lstElements.Add(opening);
            }
          }
        }
      }

      return lstElements;
    }


    /// <summary>
    /// Collects instances of every type in the element's family, not just its own type, and
    /// excludes the element itself. The element's type must be a FamilySymbol for the Family lookup
    /// to succeed.
    /// </summary>
    private List<Element> GetSimilarElements(Document doc, Element elem)
    {
      List<ElementId> idsToExclude = new List<ElementId>();
      idsToExclude.Add(elem.Id);

      List<Element> elems = new List<Element>();
      List<ElementId> symbolIds = new List<ElementId>();

      FamilySymbol familySymbol = GetElement(doc, elem.GetTypeId()) as FamilySymbol;
      Family family = familySymbol.Family;
      foreach (FamilySymbol symbol in GetSymbols(family))
      {
        symbolIds.Add(symbol.Id);
      }

      // One collector per family type; each instance has one type, so the concatenated result
      // holds no duplicates.
      foreach (ElementId familyId in symbolIds)
      {

        FilteredElementCollector col = new FilteredElementCollector(doc);
        col.OfClass(GetEquivalentType(typeof(FamilyInstance)));
        BuiltInParameter bip = new BuiltInParameter();
        // The filter reads a built-in parameter given by this literal id and compares it to each
        // family type id.
        bip = (BuiltInParameter)(-1002000);
        ParameterValueProvider pvp = new ParameterValueProvider(new ElementId((int)bip));
        FilterNumericRuleEvaluator fnrv = new FilterNumericEquals();
        FilterElementIdRule rule = new FilterElementIdRule(pvp, fnrv, familyId);
        ElementParameterFilter filter = new ElementParameterFilter(rule);
        elems.AddRange(col.WherePasses(filter).Excluding(idsToExclude).ToElements());
      }

      return elems;
    }


    /// <summary>
    /// Returns family instances whose parameter with the literal id below equals the room's id;
    /// other element classes are not included.
    /// </summary>
    private List<Element> GetElementsByRoom(Document doc, Room room)
    {
      List<Element> lstElements = new List<Element>();

      BuiltInParameter bip = new BuiltInParameter();
      bip = (BuiltInParameter)(-1002061);
      ParameterValueProvider pvp = new ParameterValueProvider(new ElementId((int)bip));
      FilterNumericRuleEvaluator fnrv = new FilterNumericEquals();
      ElementId ruleValue = new ElementId(room.Id.IntegerValue);
      FilterRule rule = new FilterElementIdRule(pvp, fnrv, ruleValue);
      ElementParameterFilter filter = new ElementParameterFilter(rule);

      FilteredElementCollector col = new FilteredElementCollector(doc);
      lstElements.AddRange(col.OfClass(typeof(FamilyInstance)).WherePasses(filter).ToElements());

      return lstElements;
    }

    /// <summary>
    /// Elements lacking a parameter with this name go to the returned general list; those that have
    /// it, whatever its value, go to specialItems. Both lists keep the input order.
    /// </summary>
    private List<Element> SplitEquipmentListBySpecialParameter(string paramName, List<Element> allEqipmentItems, out List<Element> specialItems)
    {
      List<Element> generalItems = new List<Element>();
      specialItems = new List<Element>();

      foreach (Element element in allEqipmentItems)
      {
        Parameter param = element.get_Parameter(paramName);
        if (param == null)
        {
          generalItems.Add(element);
        }
        else
        {
          specialItems.Add(element);
        }
      }

      return generalItems;
    }

    /// <summary>
    /// Unlike GetElementsByType below, this excludes element types, so only placed instances of the
    /// category are returned.
    /// </summary>
    private List<Element> GetElementsByTypeNotSymbols(Document doc, BuiltInCategory bic)
    {
      List<Element> lstElements = new List<Element>();
      FilteredElementCollector col = new FilteredElementCollector(doc);
      col.OfCategory(bic);
      lstElements.AddRange(col.WhereElementIsNotElementType().ToElements());
      return lstElements;
    }

    private List<Element> GetElementsByType(Document doc, BuiltInCategory bic)
    {
      List<Element> lstElements = new List<Element>();
      FilteredElementCollector col = new FilteredElementCollector(doc);
      col.OfCategory(bic);
      lstElements.AddRange(col.ToElements());
      return lstElements;
    }

    /// <summary>
    /// The level parameter depends on the category; any category not listed, such as doors, windows
    /// or equipment, uses FAMILY_LEVEL_PARAM. Elements lacking the chosen parameter fail the filter
    /// and are left out.
    /// </summary>
    private List<Element> GetElementsByLevelAndType(Document doc, Level level, BuiltInCategory bic)
    {
      List<Element> lstElements = new List<Element>();

      FilteredElementCollector col = new FilteredElementCollector(doc);
      col.OfCategory(bic);

      BuiltInParameter bip;
      bip = BuiltInParameter.FAMILY_LEVEL_PARAM;//for doors and windows and equipment

      if (bic == BuiltInCategory.OST_Walls)
      {
        bip = BuiltInParameter.WALL_BASE_CONSTRAINT;
      }
      else
    if (bic == BuiltInCategory.OST_Roofs)
      {
        bip = BuiltInParameter.ROOF_CONSTRAINT_LEVEL_PARAM;
      }
      else
    if (bic == BuiltInCategory.OST_Floors)
      {
        bip = BuiltInParameter.LEVEL_PARAM;
      }
      else
    if (bic == BuiltInCategory.OST_Stairs)
      {
        bip = BuiltInParameter.STAIRS_BASE_LEVEL_PARAM;
      }
      else
      if (bic == BuiltInCategory.OST_Rooms)
      {
        // Rooms and areas share the same level parameter.
        bip = BuiltInParameter.ROOM_LEVEL_ID;
      }
      else
      if (bic == BuiltInCategory.OST_Areas)
      {
        bip = BuiltInParameter.ROOM_LEVEL_ID;
      }

      ParameterValueProvider pvp = new ParameterValueProvider(new ElementId((int)bip));
      FilterNumericRuleEvaluator fnrv = new FilterNumericEquals();
      ElementId ruleValue = level.Id;
      FilterRule rule = new FilterElementIdRule(pvp, fnrv, ruleValue);
      ElementParameterFilter filter = new ElementParameterFilter(rule);

      lstElements.AddRange(col.WherePasses(filter).ToElements());

      return lstElements;
    }

    private List<Element> GetAreasByLevel(Document doc, Level level)
    {
      List<Element> areas = new List<Element>();
      FilteredElementCollector collector = new FilteredElementCollector(doc);
      // Filters by class (via GetEquivalentType) rather than by category, with the same level-id
      // rule that GetElementsByLevelAndType uses for OST_Areas.
      collector.OfClass(GetEquivalentType(typeof(Area)));
      BuiltInParameter builtInParameter = new BuiltInParameter();
      builtInParameter = BuiltInParameter.ROOM_LEVEL_ID;
      ParameterValueProvider parameterValueProvider = new ParameterValueProvider(new ElementId((int)builtInParameter));
      FilterNumericRuleEvaluator equalRule = new FilterNumericEquals();
      ElementId elementId = level.Id;
      FilterRule filterRule = new FilterElementIdRule(parameterValueProvider, equalRule, elementId);
      ElementParameterFilter filter = new ElementParameterFilter(filterRule);
      areas.AddRange(collector.WherePasses(filter).ToElements());

      return areas;
    }


    #region Sync from Revit
    /// <summary>
    /// Syncs the requested Revit elements from Revit to the client
    /// </summary>
    private void SyncElementsFromRevitToClient(UIApplication app)
    {
      // get all relevant categories
      Category categoryDoors = app.ActiveUIDocument.Document.Settings.Categories.get_Item(BuiltInCategory.OST_Doors);
      Category categoryWindows = app.ActiveUIDocument.Document.Settings.Categories.get_Item(BuiltInCategory.OST_Windows);

      List<Element> allElements = new List<Element>();

      Document doc = null;
      // The document is found by a case-insensitive path comparison. With no path, or no open
      // document matching it, doc stays null and the request is answered with a "not open"
      // message.
      if (command.filePath != null)
      {
        foreach (Document d in app.Application.Documents)
        {
          if (command.filePath.ToUpper() == d.PathName.ToUpper())
          {
            doc = d;
            break;
          }
        }
      }

      if (doc != null)
      {
        // When the client sent no parameter groups, the maximum set from GetMaximumParams is
        // filled in, and it stays on the command for later use.
        if (command.CADParamGroupList == null)
        {
          List<RevitObjects.CADParamGroup> cADParameterGroups = GetMaximumParams();
          command.CADParamGroupList = new RevitObjects.CADParamGroup[cADParameterGroups.Count];
          command.CADParamGroupList = cADParameterGroups.ToArray();
        }

        List<ElementCadObjectContainer> cADObjectsToConvert = new List<ElementCadObjectContainer>();
        if (command.RevitElementToBeChangedList != null)
        {
          // Get Elements from Revit by ID
          foreach (RevitObjects.RevitElementToBeChangedOrShown revitElement in command.RevitElementToBeChangedList)
          {
            ElementId elemId = new ElementId(revitElement.ID);
            Element elem = GetElement(doc, elemId);

            // Ids that resolve to nothing, or to elements without a category, are dropped
            // silently, so the output can hold fewer records than the request.
            if ((elem != null) && (elem.Category != null))
            {
              allElements.Add(elem);
            }
          }
        }


        foreach (Element elem in allElements)
        {
          cADObjectsToConvert.Add(GetContainerFromElement(elem));
        }

        try
        {
          // The result takes its file path from the matched document, so it holds Revit's spelling
          // of the path rather than the client's.
          result = new RevitObjects.RevitObjects("REVIT_OUTPUT", "Element-Ausgabe", revitVersion, revitFlavour, revitBuild, pluginVersion, GetPluginPath(), 0);

          result.filePath = doc.PathName;

          List<RevitObjects.GInfoCADObject> outList;
          outList = GetGInfoCADObjectsFromRevitElements(app, ref cADObjectsToConvert, true, false);

          if (outList.Count > 0)
          {
            result.GInfoTypenList = new RevitObjects.GInfoCADObject[outList.Count];
            result.GInfoTypenList = outList.ToArray();
          }

          // The command is cleared only after the result is ready; the request loop treats
          // isCompleted with a null command as a finished request.
          result.IsCompleted = true;
          isCompleted = true;
          command = null;
          isBusy = false;
        }
        catch (Exception ex)
        {
          Log("Error", ex);
          // Code -1 marks an error message to the client; the "not open" branch below uses code 2.
          SendMessageToClient("Error: " + ex.StackTrace + ", " + ex.InnerException, -1);
          result.IsCompleted = true;
          isCompleted = true;
          isBusy = false;
          command = null;
        }
      }
      else
      {
        SendMessageToClient("Dokument ist nicht geöffnet.", 2);

        isCompleted = true;
        isBusy = false;
        command = null;
      }

      // Runs after both branches, so IsCompleted and isBusy are set again even after the earlier
      // assignments.
      result.IsCompleted = true;
      isBusy = false;
    }
    #endregion

    #region Save

    private void SaveImageFile(UIApplication app)
    {
      Document doc = null;

      foreach (Document d in app.Application.Documents)
      {
        // Unsaved documents have an empty path, and Path.GetFullPath throws on an empty string, so
        // they are skipped before comparing.
        if (string.IsNullOrEmpty(d.PathName))
        {
          continue;
        }

        // Full paths are compared case-insensitively, so relative forms and different casing of
        // the same file still match.
        if (string.Compare(Path.GetFullPath(d.PathName), Path.GetFullPath(command.filePath), true) == 0)
        {
          doc = d;
          break;
        }
      }

      if (doc != null)
      {
        if (command.imageTargetFilePath != null)
        {
          try
          {
            // Delete if it already exists
            FileInfo fi = new FileInfo(command.imageTargetFilePath);
            if (fi.Exists)
            {
              fi.Delete();
            }
            // Save new image file
            ImageExportOptions options = new ImageExportOptions();
            options.FilePath = command.imageTargetFilePath;
            options.ImageResolution = ImageResolution.DPI_150;
            options.ZoomType = ZoomFitType.FitToPage;
            options.FitDirection = FitDirectionType.Horizontal;
            options.PixelSize = 512;
            options.ExportRange = ExportRange.CurrentView;
            options.ViewName = "ViewXY";
            options.ShadowViewsFileType = ImageFileType.JPEGLossless;

            bool savingSucceeded = true;
            try
            {
              // If the first export throws but a file was written anyway, that file is deleted and
              // the export is tried once more. If no file exists after the failure, the save
              // counts as failed without a retry.
              doc.ExportImage(options);  
            }
            catch (Exception ex)
            {
              Log("Error", ex);
              if (File.Exists(command.imageTargetFilePath))
              {
                try
                {
                  File.Delete(command.imageTargetFilePath);

                  doc.ExportImage(options);
                }
                catch (Exception ex2)
                {
                  Log("Error", ex2);
                  savingSucceeded = false;
                }
              }
              else
              {
                savingSucceeded = false;
              }
            }


            if (savingSucceeded)
            {
              try
              {
                // On success the image path takes the place of the plugin path used in the sync
                // result, so the client learns where the file went.
                result = new RevitObjects.RevitObjects("REVIT_OUTPUT", "Bild gespeichert.", revitVersion, revitFlavour, revitBuild, pluginVersion, command.imageTargetFilePath, 0);
                result.IsCompleted = true;
                isCompleted = true;
                isBusy = false;
                command = null;
              }
              catch (Exception ex)
              {
                Log("Error", ex);
                SendMessageToClient("Error: " + ex.StackTrace + ", " + ex.InnerException, -1);
                command = null;
              }
            }
            else
            {
              // The failure paths clear the command but do not set isCompleted; only the success
              // path does.
              SendMessageToClient("File " + command.imageTargetFilePath + " could not be saved.", -1);
              command = null;
            }
          }
          catch (Exception ex)
          {
            Log("Error", ex);
            SendMessageToClient("Revit connected, but an error occurred: " + ex.StackTrace + ", " + ex.InnerException, -1);
            command = null;
          }
        }
      }
      else
      {
        SendMessageToClient("File " + command.imageTargetFilePath + " could not be saved because " + command.filePath + " was not opened.", -1);
        command = null;
      }

      // Reached on every path, including the one with no target path, where nothing is exported or
      // sent and the command stays set.
      isBusy = false;
    }

    private void SaveFile(UIApplication app)
    {
      Document doc = null;
      foreach (Document d in app.Application.Documents)
      {
        // Exact, case-sensitive path comparison with no break, so if several documents match, the
        // last one wins.
        if (d.PathName == command.filePath)
        {
          doc = d;
        }
      }

      if (doc != null)
      {
        bool savingSucceeded = false;
        try
        {
          // Save writes to the document's existing path; no new path is given.
          doc.Save();
          savingSucceeded = true;
        }
        catch (Exception ex)
        {
          Log("Error when saving file for Autodesk licensing test " + app.ActiveUIDocument.Document.PathName, ex);
        }

        if (savingSucceeded)
        {
          // Code 0 reports success and -1 failure. This method leaves the command and isCompleted
          // unchanged and only clears isBusy.
          SendMessageToClient("File " + command.filePath + " has been saved.", 0);
        }
        else
        {
          SendMessageToClient("File " + command.filePath + " could not be saved.", -1);
        }
      }
      else
      {
        SendMessageToClient("File " + command.filePath + " has not been saved because it was not opened.", -1);
      }
      isBusy = false;
    }

    #endregion
  }


}
