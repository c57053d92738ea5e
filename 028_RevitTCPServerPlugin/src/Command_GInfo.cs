/*
 * Handlers of a partial command class that serve the request held in RevitTCPServerPlugin.command
 * against the active Revit document. They export printable floor plans to DWF, build room reports
 * either in memory or as an HTML file, and list roof, building pad, ceiling and floor types with
 * numbered per-layer material, thickness and function fields. Each handler either stores a new
 * RevitObjects in the static RevitTCPServerPlugin.result or sends a coded message to the client.
 * It then sets isCompleted to true, isBusy to false and command to null. The three room handlers
 * use the same selection step: rooms from the command's element list, or all placed rooms when
 * none of those resolve.
 */
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Selection;
using Microsoft.Win32;
using RevitObjects;
using System;
using System.CodeDom.Compiler;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.Remoting.Messaging;
using System.Runtime.ConstrainedExecution;
using System.Security.Permissions;
using System.Windows.Forms;
using System.Xml;
using Document = Autodesk.Revit.DB.Document;

using Autodesk.Revit.Creation;
using Autodesk.Revit.DB.Events;

using Autodesk.Revit.DB.IFC;

using log4net;

using Application = Autodesk.Revit.ApplicationServices.Application;
using Point = Autodesk.Revit.DB.Point;
using Line = Autodesk.Revit.DB.Line;
using Form1 = System.Windows.Forms.Form;

using System.IO.Compression;
using RTCPS = RevitTCPServerPlugin.RevitTCPServerSettings;

namespace RevitTCPServerPlugin
{
    public partial class Command_GInfo : Autodesk.Revit.UI.IExternalCommand
    {
        #region method Write_DWF_FromAllViewPlans

        /// <summary>
        /// Alle Grundrisse in ein DWF-File, so wie es Autodesk vorsieht
        /// </summary>
        private void Write_DWF_FromAllViewPlans(UIApplication app)
        {
            // Stays false unless Export runs and returns true, and only this value decides whether
            // the client gets the success or the failure message at the end.
            bool result = false;

            Document activeDoc = app.ActiveUIDocument.Document;

            // Export takes all views in one call, so every plan from GetFloorPlans is gathered
            // into this set first.
            ViewSet viewSet = new ViewSet();

            List<ViewPlan> floorPlans = GetFloorPlans(app);

            foreach (ViewPlan floorPlan in floorPlans)
            {
                viewSet.Insert(floorPlan);
            }

            // With no target folder nothing is exported, result stays false, and the client still
            // gets the failure message after the log entry.
            if (RevitTCPServerPlugin.command.imageTargetFilePath != null)
            {
                // An empty plan list is logged and also ends in the failure message, because
                // result is never set.
                if (floorPlans.Count > 0)
                { 
                    // Export runs inside this transaction. It is committed after a completed
                    // export and rolled back in the catch.
                    Transaction t = new Transaction(activeDoc, RTCPS.dwfExport);
                    try
                    {
                        // The transaction must be started before Export and committed after it.
                        t.Start();
                        DWFExportOptions ExportOptions = new DWFExportOptions();

                        // Ziel-Ordner anlegen, sofern er nicht besteht

                        if (!(Directory.Exists(RevitTCPServerPlugin.command.imageTargetFilePath)))
                        {
                            // CreateDirectory also creates any missing parent folders, so a deep
                            // target path can be used directly.
                            Directory.CreateDirectory(RevitTCPServerPlugin.command.imageTargetFilePath);
                        }

                        // Object data is included alongside the graphics.
                        ExportOptions.ExportObjectData = true;
                        // Raster content is written lossless at high quality.
                        ExportOptions.ImageFormat = DWFImageFormat.Lossless;
                        ExportOptions.ImageQuality = DWFImageQuality.High;
                        // With MergedViews false each view is written to its own file rather than
                        // being merged into one.
                        ExportOptions.MergedViews = false;
                        // Sheets are ISO A0 in landscape orientation, because PortraitLayout is
                        // false.
                        ExportOptions.PaperFormat = ExportPaperFormat.ISO_A0;
                        ExportOptions.PortraitLayout = false;
                        // StopOnError false lets the export continue past a view that fails
                        // instead of aborting the whole set.
                        ExportOptions.StopOnError = false;

                        // Files go into the target folder with the document title as the base
                        // name. The returned bool becomes result, so an export that returns false
                        // leads to the failure message without an exception.
                        result = activeDoc.Export(RevitTCPServerPlugin.command.imageTargetFilePath, activeDoc.Title, viewSet, ExportOptions);

                        // Commit comes only after Export, so an exception in Export skips it and
                        // the catch rolls back.
                        t.Commit();

                        // Set only when both Export and Commit completed without an exception.
                        RevitTCPServerPlugin.currentSyncStatus = -1;
                    }
                    catch(Exception eX)
                    {
                        // Any exception in folder creation, export or commit is logged, the
                        // transaction is rolled back, and result is forced to false.
                        RevitTCPServerPlugin.Log("Could not update Revit elements. Exception: " + eX);
                        t.RollBack();
                        result = false;
                    }
                }
                else
                {
                    // The message goes through LogException although no exception occurred.
                    // Control then falls through to the failure message.
                    RevitTCPServerPlugin.LogException("No floor plans defined, so nothing will be exported to dwf.");
                }
            }
            else 
            {
                // A null target path is logged the same way, and no directory or transaction is
                // touched.
                RevitTCPServerPlugin.LogException("RevitTCPServerPlugin.command.imageTargetFilePath == null");
            }

            if (result)
            {
                // Success is reported with code 0.
                RevitTCPServerPlugin.SendMessageToClient("DWFs have been saved.", 0);
            }
            else
            {
                // 27 is passed as the message code for a failure, while success uses 0.
                RevitTCPServerPlugin.SendMessageToClient("DWFs could not be saved.", 27);

            }
            
            // The shared state is reset after the client message, whatever the export result. The
            // next command therefore starts with no command set and the plugin not busy.
            RevitTCPServerPlugin.isCompleted = true;

            RevitTCPServerPlugin.isBusy = false;

            RevitTCPServerPlugin.command = null;
        }
        #endregion

        #region method GetFloorPlans

        /// <summary>
        /// Filters GetViewPlans down to printable floor plans without an owning view. Example: a
        /// printable FloorPlan with OwnerViewId -1 (InvalidElementId) is kept, a printable
        /// CeilingPlan is dropped by the ViewType test, and a FloorPlan whose OwnerViewId is a real
        /// element id is dropped.
        /// </summary>
        private List<ViewPlan> GetFloorPlans(UIApplication app)
        {
            List<ViewPlan> result = new List<ViewPlan>();
            List<ViewPlan> viewPlans = GetViewPlans(app);
            foreach (ViewPlan viewPlan in viewPlans) {
                // Views that cannot be printed are excluded before the type check.
                if (viewPlan.CanBePrinted == true)
                {
                    
                    if (viewPlan.ViewType == ViewType.FloorPlan)
                    {
                        // A null OwnerViewId counts as having no owning view.
                        if (viewPlan.OwnerViewId == null)
                        {
                            result.Add(viewPlan);
                        }
                        else
                        {
                            // -1 is the integer value of ElementId.InvalidElementId, meaning no
                            // owner.
                            if (viewPlan.OwnerViewId.IntegerValue == -1)
                            {
                                result.Add(viewPlan);
                            }
                        }
                    }
                }
            }
            // May be empty; Write_DWF logs that case and reports failure.
            return result;
        }

        #endregion

        #region method GetRoomRoofReport

        /// <summary>
        /// Methode um Report mit RaumInfos zu erzeugen
        /// </summary>

        private void GetRoomRoofReport(UIApplication app)
        {
            // The active UI document provides the document that rooms are read from.
            UIDocument uidoc = app.ActiveUIDocument;
            Document doc = uidoc.Document;

            try
            {
                //Eine Liste mit REVIT-Elementen zu haben ist hilfreich, denn so können sowohl einzelne als auch alle RAUM-Elemente ausgewertet werden
                List<Room> roomList = new List<Room>();

                // Ggf. entsprechende RAUM-Elemente aus Liste der zu ändernden REVIT-Elemente beziehen:
                if (RevitTCPServerPlugin.command.RevitElementToBeChangedList != null && RevitTCPServerPlugin.command.RevitElementToBeChangedList.Length > 0)
                {
                    // Each transferred element ID is resolved in the active document. IDs that do
                    // not resolve to a placed room are skipped silently, so the loop never throws
                    // because of a wrong element kind.
                    for (int i = 0; i < RevitTCPServerPlugin.command.RevitElementToBeChangedList.Length; i++)
                    {
                        // The ElementId is built from the integer ID carried by the transferred
                        // element.
                        ElementId elementId = new ElementId(RevitTCPServerPlugin.command.RevitElementToBeChangedList[i].ID);
                        if (elementId != null)
                        {
                            // The as-cast yields null for elements that are not rooms, for example
                            // a wall ID sent by the client.
                            Room thisRoom = RevitTCPServerPlugin.GetElement(doc, elementId) as Room;
                            if (thisRoom != null)
                            {
                                // Rooms with no Location are left out, both here and in the
                                // fallback below.
                                if (thisRoom.Location != null)
                                {
                                    roomList.Add(thisRoom);
                                }
                            }
                        }
                    }
                }
                //ansonsten hole alle raum-Elemente, falls in der Liste nichts vorher stand:
                if (roomList.Count == 0)
                {
                    // The fallback also runs when a list was sent but none of its IDs gave a
                    // placed room. Example: a list holding only a door ID and an unplaced room ID
                    // produces a report for every placed room in the model.
                    foreach (Element element in RevitTCPServerPlugin.GetRooms(doc))
                    {
                        Room room = element as Room;
                        if (room != null)
                        {
                            if (room.Location != null)
                            {
                                roomList.Add(room);
                            }
                        }
                    }
                }

                // RoofRoomData receives the class fields m_revit and m_v3d together with the
                // chosen rooms and returns the objects sent back to the client.
                List<GInfoCADObject> GInfoTypenList = RevitTCPServerPlugin.RoofRoomData(m_revit, doc, roomList, m_v3d);
                
                // The result header carries the Revit version, flavour and build, the plugin
                // version and path, a 0 argument, and the document's file path.
                RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_OUTPUT", "Element-Ausgabe", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0, app.ActiveUIDocument.Document.PathName);
                RevitTCPServerPlugin.result.GInfoTypenList = new GInfoCADObject[GInfoTypenList.Count];
                // The result array has the same count and order as the list returned by
                // RoofRoomData.
                RevitTCPServerPlugin.result.GInfoTypenList = GInfoTypenList.ToArray();
                // The result is flagged complete before the shared flags are reset, so any reader
                // that checks isCompleted finds a finished result.
                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.command = null;
                RevitTCPServerPlugin.isBusy = false;
            }
            catch (Exception e)
            {
                // On an exception a new result is not built, so RevitTCPServerPlugin.result keeps
                // whatever it held before. The client gets the message with code -1 instead.
                RevitTCPServerPlugin.Log("Error", e);
                RevitTCPServerPlugin.SendMessageToClient("Fehler beim Lesen der Raum-zu-Dach-Beziehungen", -1);
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;
                RevitTCPServerPlugin.command = null;
            }

            // These resets run after both the success path and the catch.
            RevitTCPServerPlugin.isCompleted = true;
            RevitTCPServerPlugin.isBusy = false;
            RevitTCPServerPlugin.command = null;

        }
        #endregion
        
        #region method GetReport

        /// <summary>
        /// Methode um Report mit RaumInfos zu erzeugen
        /// </summary>

        private void GetReport(UIApplication app)
        {
            // Same structure as GetRoomRoofReport; only the export call differs.
            UIDocument uidoc = app.ActiveUIDocument;
            Document doc = uidoc.Document;

            try
            {
                //Eine Liste mit REVIT-Elementen zu haben ist hilfreich, denn so können sowohl einzelne als auch alle RAUM-Elemente ausgewertet werden
                List<Room> roomList = new List<Room>();

                // Ggf. entsprechende RAUM-Elemente aus Liste der zu ändernden REVIT-Elemente beziehen:
                if (RevitTCPServerPlugin.command.RevitElementToBeChangedList != null && RevitTCPServerPlugin.command.RevitElementToBeChangedList.Length > 0)
                {
                    // Room selection works exactly as in GetRoomRoofReport: resolve each ID, keep
                    // placed rooms, otherwise fall back to all placed rooms.
                    for (int i = 0; i < RevitTCPServerPlugin.command.RevitElementToBeChangedList.Length; i++)
                    {
                        ElementId elementId = new ElementId(RevitTCPServerPlugin.command.RevitElementToBeChangedList[i].ID);
                        if (elementId != null)
                        {
                            Room thisRoom = RevitTCPServerPlugin.GetElement(doc, elementId) as Room;
                            if (thisRoom != null)
                            {
                                if (thisRoom.Location != null)
                                {
                                    roomList.Add(thisRoom);
                                }
                            }
                        }
                    }
                }
                //ansonsten hole alle raum-Elemente, falls in der Liste nichts vorher stand:
                if (roomList.Count == 0)
                {
                    // Fallback to every placed room when the explicit list gave none.
                    foreach (Element element in RevitTCPServerPlugin.GetRooms(doc))
                    {
                        Room room = element as Room;
                        if (room != null)
                        {
                            if (room.Location != null)
                            {
                                roomList.Add(room);
                            }
                        }
                    }
                }

                // ExportRoomData is called with an empty file path and the flag pair false, true.
                // WriteReport passes a real path and true, false instead, and only this method
                // places the returned objects in the result.
                List<GInfoCADObject> GInfoTypenList = RevitTCPServerPlugin.ExportRoomData(m_revit, doc, "", roomList, false, true);

                
                // The header is built the same way as in GetRoomRoofReport.
                RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_OUTPUT", "Element-Ausgabe", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0, app.ActiveUIDocument.Document.PathName);
                RevitTCPServerPlugin.result.GInfoTypenList = new GInfoCADObject[GInfoTypenList.Count];
                // The returned room objects become the result list in their original order.
                RevitTCPServerPlugin.result.GInfoTypenList = GInfoTypenList.ToArray();
                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.command = null;
                RevitTCPServerPlugin.isBusy = false;
            }
            catch (Exception e)
            {
                // The failure is logged with the exception and reported with code -1, and the
                // previous result is left unchanged.
                RevitTCPServerPlugin.Log("Error", e);
                RevitTCPServerPlugin.SendMessageToClient("Fehler beim Lesen des Reports", -1);
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;
                RevitTCPServerPlugin.command = null;
            }

            // Reset on both paths, as in the other handlers.
            RevitTCPServerPlugin.isCompleted = true;
            RevitTCPServerPlugin.isBusy = false;
            RevitTCPServerPlugin.command = null;

        }
        #endregion

        #region method WriteReport

        /// <summary>
        /// Methode um Report mit RaumInfos zu erzeugen und in HTML-Datei abzuspeichern
        /// </summary>

        private void WriteReport(UIApplication app)
        {
            // Uses the same room selection as GetReport, but writes the report to a file.
            UIDocument uidoc = app.ActiveUIDocument;
            Document doc = uidoc.Document;

            try
            {
                //Eine Liste mit REVIT-Elementen zu haben ist hilfreich, denn so können sowohl einzelne als auch alle RAUM-Elemente ausgewertet werden
                List<Room> roomList = new List<Room>();

                // Ggf. entsprechende RAUM-Elemente aus Liste der zu ändernden REVIT-Elemente beziehen:
                if (RevitTCPServerPlugin.command.RevitElementToBeChangedList != null && RevitTCPServerPlugin.command.RevitElementToBeChangedList.Length > 0)
                {
                    // Explicitly listed IDs are resolved first, keeping only placed rooms.
                    for (int i = 0; i < RevitTCPServerPlugin.command.RevitElementToBeChangedList.Length; i++)
                    {
                        ElementId elementId = new ElementId(RevitTCPServerPlugin.command.RevitElementToBeChangedList[i].ID);
                        if (elementId != null)
                        {
                            Room thisRoom = RevitTCPServerPlugin.GetElement(doc, elementId) as Room;
                            if (thisRoom != null)
                            {
                                if (thisRoom.Location != null)
                                {
                                    roomList.Add(thisRoom);
                                }
                            }
                        }
                    }
                }
                //ansonsten hole alle raum-Elemente, falls in der Liste nichts vorher stand:
                if (roomList.Count == 0)
                {
                    // Fallback to all placed rooms when the list is missing, empty or gave no
                    // room.
                    foreach (Element element in RevitTCPServerPlugin.GetRooms(doc))
                    {
                        Room room = element as Room;
                        if (room != null)
                        {
                            if (room.Location != null)
                            {
                                roomList.Add(room);
                            }
                        }
                    }
                }

                // The report path is the user's Personal (Documents) folder plus the document
                // title and ".html". Example: a model titled Haus is written to Haus.html in that
                // folder.
                string reportFilePath = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal), doc.Title + ".html");
                // An existing report with the same name is deleted first, so no content from an
                // earlier run remains at that path.
                if (File.Exists(reportFilePath))
                {
                    File.Delete(reportFilePath);
                }

                // A file path and the flag pair true, false are passed here. The returned list is
                // used only to judge success and is not copied into the result.
                List<GInfoCADObject> GInfoTypenList = RevitTCPServerPlugin.ExportRoomData(m_revit, doc, reportFilePath, roomList, true, false);

                
                RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_OUTPUT", "Element-Ausgabe", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0, app.ActiveUIDocument.Document.PathName);

                // An empty list counts as a failed write. errorCode -1 and a message are set on
                // the result, yet the result is still marked complete below.
                if (GInfoTypenList.Count == 0)
                {
                    RevitTCPServerPlugin.result.errorCode = -1;
                    RevitTCPServerPlugin.result.errorMessage = "Report konnte nicht geschrieben werden.";
                }
                
                // Completion is flagged whether or not the error fields were set.
                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.command = null;
                RevitTCPServerPlugin.isBusy = false;
            }
            catch (Exception e)
            {
                RevitTCPServerPlugin.Log("Error", e);
                // Exceptions, for example from File.Delete on a locked file, reach this message
                // with code -1.
                RevitTCPServerPlugin.SendMessageToClient("Fehler beim Schreiben des Reports", -1);
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;
                RevitTCPServerPlugin.command = null;
            }

            // Final reset, shared by the success and error paths.
            RevitTCPServerPlugin.isCompleted = true;
            RevitTCPServerPlugin.isBusy = false;
            RevitTCPServerPlugin.command = null;

        }
        #endregion
               
        #region method GetRoofTypes

        /// <summary>
        /// Methode zurück gegebenen Dachtypen des Modells
        /// </summary>

        private void GetRoofTypes(UIApplication app)
        {
            // The active document is the source of every roof type listed below.
            UIDocument uidoc = app.ActiveUIDocument;
            Document doc = uidoc.Document;

            try
            {
                // All roof types of the model are collected; each becomes one GInfoCADObject.
                List<RoofType> roofTypeList = RevitTCPServerPlugin.GetElements<RoofType>(app, doc);

                List<GInfoCADObject> typenliste = new List<GInfoCADObject>();

                foreach (RoofType roofType in roofTypeList)
                {
                    // The constructor string tags the object kind. cadGUID and cadHandle carry the
                    // type's UniqueId and integer Id, so the client can match the object back to
                    // the Revit element.
                    GInfoCADObject typ = new GInfoCADObject("REVITDBROOF");
                    typ.cadGUID = roofType.UniqueId;
                    typ.cadHandle = roofType.Id.IntegerValue;
                    typ.objectName = roofType.Name;
                    // The group name is stored in German and English.
                    typ.typenGruppe = "Dach";
                    typ.typenGruppe_en = "Roof";

                    // Layers come from the roof type's structure. Each entry exposes csl, from
                    // which material and function are read.
                    List<WallLayer> roofLayers = RevitTCPServerPlugin.GetRoofLayersFromRoof(app, roofType);

                    List<GInfoFeld> felder = new List<GInfoFeld>();
                    // The name field always comes first, typed STRING with length 255.
                    felder.Add(new GInfoFeld("ROOF_TYPE_NAME", "Name", "Name", "ROOF_TYPE_NAME", "STRING", 255, true, roofType.Name));
                    // Layer fields are numbered from 1, three per layer. Example: a roof type with
                    // 2 layers yields ROOF_TYPE_NAME, MATERIAL_ID_1, THICKNESS_1, FUNCTION_ID_1,
                    // MATERIAL_ID_2, THICKNESS_2, FUNCTION_ID_2, which is 1 + 3×2 = 7 fields.
                    int i = 0;
                    foreach (WallLayer roofLayer in roofLayers)
                    {
                        i++;
                        // The material ID is resolved from the layer's csl and sent as an INT
                        // field.
                        int materialId = RevitTCPServerPlugin.GetMaterialID(app, roofLayer.csl);
                        felder.Add(new GInfoFeld("MATERIAL_ID_" + i, "Material-ID " + i, "Material Id " + i, "MATERIAL_ID_" + i, "INT", 0, true, materialId.ToString()));
                        // The thickness is converted to meters. double.ToString uses the current
                        // culture, so 0.25 appears as "0,25" under a German culture.
                        double thisThicknessInMeters = roofLayer.GetThicknessInMeters();
                        felder.Add(new GInfoFeld("THICKNESS_" + i, "Stärke " + i, "Thickness " + i, "THICKNESS_" + i, "DOUBLE", 0, true, thisThicknessInMeters.ToString()));
                        // The layer function enum is sent as its integer value in the FUNCTION_ID
                        // field.
                        RevitTCPServerPlugin.LayerFunction thisLayerFunction = RevitTCPServerPlugin.GetLayerFunctionFromLayer(roofLayer.csl);
                        felder.Add(new GInfoFeld("FUNCTION_ID_" + i, "Funktion " + i, "Function " + i, "FUNCTION_ID_" + i, "INT", 0, true, ((int)thisLayerFunction).ToString()));
                    }
                    typ.parameters = new GInfoFeld[felder.Count];
                    // The field array keeps insertion order: the name first, then the layer
                    // triples in layer order.
                    typ.parameters = felder.ToArray();
                    typenliste.Add(typ);
                }

                // Built only after every type has been processed, so an exception in any type
                // leaves the previous result in place.
                RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_OUTPUT", "Element-Ausgabe", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0, app.ActiveUIDocument.Document.PathName);
                RevitTCPServerPlugin.result.GInfoTypenList = new GInfoCADObject[typenliste.Count];
                RevitTCPServerPlugin.result.GInfoTypenList = typenliste.ToArray();
                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.command = null;
                RevitTCPServerPlugin.isBusy = false;
            }
            catch (Exception e)
            {
                RevitTCPServerPlugin.Log("Error", e);
                // Any exception during collection or field building ends here with code -1.
                RevitTCPServerPlugin.SendMessageToClient("Fehler beim Lesen der Dachtypen", -1);
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;
                RevitTCPServerPlugin.command = null;
            }

            // Shared reset after success or error.
            RevitTCPServerPlugin.isCompleted = true;
            RevitTCPServerPlugin.isBusy = false;
            RevitTCPServerPlugin.command = null;

        }

        #endregion

        #region method GetBuildingPadTypes

        /// <summary>
        /// Methode zurück gegebenen Bodenplattentypen des Modells
        /// </summary>

        private void GetBuildingPadTypes(UIApplication app)
        {
            // Follows the same pattern as GetRoofTypes for building pad types.
            UIDocument uidoc = app.ActiveUIDocument;
            Document doc = uidoc.Document;

            try
            {
                List<GInfoCADObject> typenliste = new List<GInfoCADObject>();

                // Collects all building pad types of the active document.
                List<BuildingPadType> buildingPadTypeList = RevitTCPServerPlugin.GetElements<BuildingPadType>(app, doc);

                foreach (BuildingPadType buildingPadType in buildingPadTypeList)
                {

                    // Tagged as a building pad object, with UniqueId and integer Id for matching
                    // back to the model.
                    GInfoCADObject typ = new GInfoCADObject("REVITDBBUILDINGPAD");
                    typ.cadGUID = buildingPadType.UniqueId;
                    typ.cadHandle = buildingPadType.Id.IntegerValue;
                    typ.objectName = buildingPadType.Name;

                    // The German group is "Sohle" and the English one is "Building Pad".
                    typ.typenGruppe = "Sohle";
                    typ.typenGruppe_en = "Building Pad";

                    List<WallLayer> buildingPadLayers = new List<WallLayer>();
                    // The layer list from the building pad type replaces the empty list created on
                    // the line above.
                    buildingPadLayers = RevitTCPServerPlugin.GetBuildingPadLayersFromBuildingPad(app, buildingPadType);

                    List<GInfoFeld> felder = new List<GInfoFeld>();
                    // The name field uses the BUILDINGPAD_TYPE_NAME key; the layer fields use the
                    // same numbered keys as the roof types.
                    felder.Add(new GInfoFeld("BUILDINGPAD_TYPE_NAME", "Name", "Name", "BUILDINGPAD_TYPE_NAME", "STRING", 255, true, buildingPadType.Name));
                    int i = 0;
                    // One MATERIAL_ID, THICKNESS and FUNCTION_ID triple is added per layer,
                    // numbered from 1.
                    foreach (WallLayer buildingPadLayer in buildingPadLayers)
                    {
                        i++;
                        int materialId = RevitTCPServerPlugin.GetMaterialID(app, buildingPadLayer.csl);
                        felder.Add(new GInfoFeld("MATERIAL_ID_" + i, "Material-ID " + i, "Material Id " + i, "MATERIAL_ID_" + i, "INT", 0, true, materialId.ToString()));
                        double thisThicknessInMeters = buildingPadLayer.GetThicknessInMeters();
                        // The thickness in meters is written with culture-dependent formatting, as
                        // for roofs.
                        felder.Add(new GInfoFeld("THICKNESS_" + i, "Stärke " + i, "Thickness " + i, "THICKNESS_" + i, "DOUBLE", 0, true, thisThicknessInMeters.ToString()));
                        RevitTCPServerPlugin.LayerFunction thisLayerFunction = RevitTCPServerPlugin.GetLayerFunctionFromLayer(buildingPadLayer.csl);
                        felder.Add(new GInfoFeld("FUNCTION_ID_" + i, "Funktion " + i, "Function " + i, "FUNCTION_ID_" + i, "INT", 0, true, ((int)thisLayerFunction).ToString()));
                    }
                    typ.parameters = new GInfoFeld[felder.Count];
                    typ.parameters = felder.ToArray();
                    typenliste.Add(typ);
                }

                // The result holds one object per building pad type, in collection order.
                RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_OUTPUT", "Element-Ausgabe", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0, app.ActiveUIDocument.Document.PathName);
                RevitTCPServerPlugin.result.GInfoTypenList = new GInfoCADObject[typenliste.Count];
                RevitTCPServerPlugin.result.GInfoTypenList = typenliste.ToArray();
                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.command = null;
                RevitTCPServerPlugin.isBusy = false;
            }
            catch (Exception e)
            {
                // Errors are logged and reported with code -1; the client message is the one used
                // for ceiling and floor types.
                RevitTCPServerPlugin.Log("Error", e);
                RevitTCPServerPlugin.SendMessageToClient("Fehler beim Lesen der Deckentypen", -1);
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;
                RevitTCPServerPlugin.command = null;
            }

            // Shared reset after success or error.
            RevitTCPServerPlugin.isCompleted = true;
            RevitTCPServerPlugin.isBusy = false;
            RevitTCPServerPlugin.command = null;

        }

        #endregion

        #region method GetCeilingTypes

        /// <summary>
        /// Methode zurück gegebenen Deckentypen des Modells
        /// </summary>

        private void GetCeilingTypes(UIApplication app)
        {
            // Same layer export pattern as the other type handlers, applied to ceiling types.
            UIDocument uidoc = app.ActiveUIDocument;
            Document doc = uidoc.Document;

            try
            {
                List<GInfoCADObject> typenliste = new List<GInfoCADObject>();

                // Collects all ceiling types of the active document.
                List<CeilingType> ceilingTypeList = RevitTCPServerPlugin.GetElements<CeilingType>(app, doc);

                foreach (CeilingType ceilingType in ceilingTypeList)
                {
                    // The REVITDBCEILING tag is what separates these objects from floor types,
                    // because both use the group names "Decke" and "Floor".
                    GInfoCADObject typ = new GInfoCADObject("REVITDBCEILING");
                    typ.cadGUID = ceilingType.UniqueId;
                    typ.cadHandle = ceilingType.Id.IntegerValue;
                    typ.objectName = ceilingType.Name;

                    typ.typenGruppe = "Decke";
                    typ.typenGruppe_en = "Floor";

                    List<WallLayer> ceilingLayers = new List<WallLayer>();
                    // The layer list from the ceiling type replaces the empty list created above.
                    ceilingLayers = RevitTCPServerPlugin.GetCeilingLayersFromCeiling(app, ceilingType);

                    List<GInfoFeld> felder = new List<GInfoFeld>();
                    // The name field is keyed CEILING_TYPE_NAME.
                    felder.Add(new GInfoFeld("CEILING_TYPE_NAME", "Name", "Name", "CEILING_TYPE_NAME", "STRING", 255, true, ceilingType.Name));
                    int i = 0;
                    // Per-layer triples are numbered from 1, as in GetRoofTypes.
                    foreach (WallLayer ceilingLayer in ceilingLayers)
                    {
                        i++;
                        int materialId = RevitTCPServerPlugin.GetMaterialID(app, ceilingLayer.csl);
                        felder.Add(new GInfoFeld("MATERIAL_ID_" + i, "Material-ID " + i, "Material Id " + i, "MATERIAL_ID_" + i, "INT", 0, true, materialId.ToString()));
                        double thisThicknessInMeters = ceilingLayer.GetThicknessInMeters();
                        felder.Add(new GInfoFeld("THICKNESS_" + i, "Stärke " + i, "Thickness " + i, "THICKNESS_" + i, "DOUBLE", 0, true, thisThicknessInMeters.ToString()));
                        RevitTCPServerPlugin.LayerFunction thisLayerFunction = RevitTCPServerPlugin.GetLayerFunctionFromLayer(ceilingLayer.csl);
                        felder.Add(new GInfoFeld("FUNCTION_ID_" + i, "Funktion " + i, "Function " + i, "FUNCTION_ID_" + i, "INT", 0, true, ((int)thisLayerFunction).ToString()));
                    }
                    typ.parameters = new GInfoFeld[felder.Count];
                    typ.parameters = felder.ToArray();
                    typenliste.Add(typ);
                }

                // The result holds one object per ceiling type.
                RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_OUTPUT", "Element-Ausgabe", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0, app.ActiveUIDocument.Document.PathName);
                RevitTCPServerPlugin.result.GInfoTypenList = new GInfoCADObject[typenliste.Count];
                RevitTCPServerPlugin.result.GInfoTypenList = typenliste.ToArray();
                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.command = null;
                RevitTCPServerPlugin.isBusy = false;
            }
            catch (Exception e)
            {
                // Errors are logged and reported to the client with code -1.
                RevitTCPServerPlugin.Log("Error", e);
                RevitTCPServerPlugin.SendMessageToClient("Fehler beim Lesen der Deckentypen", -1);
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;
                RevitTCPServerPlugin.command = null;
            }

            // Shared reset after success or error.
            RevitTCPServerPlugin.isCompleted = true;
            RevitTCPServerPlugin.isBusy = false;
            RevitTCPServerPlugin.command = null;

        }

        #endregion

        #region method GetFloorTypes

        /// <summary>
        /// Methode zurück gegebenen Deckentypen des Modells
        /// </summary>

        private void GetFloorTypes(UIApplication app)
        {
            // Same pattern again, for floor types.
            UIDocument uidoc = app.ActiveUIDocument;
            Document doc = uidoc.Document;

            try
            {

                // Collects all floor types of the active document.
                List<FloorType> floorTypeList = RevitTCPServerPlugin.GetElements<FloorType>(app, doc);

                List<GInfoCADObject> typenliste = new List<GInfoCADObject>();

                foreach (FloorType floorType in floorTypeList)
                {
                    // Tagged REVITDBFLOOR with the same German and English group as ceiling types.
                    GInfoCADObject typ = new GInfoCADObject("REVITDBFLOOR");
                    typ.cadGUID = floorType.UniqueId;
                    typ.cadHandle = floorType.Id.IntegerValue;
                    typ.objectName = floorType.Name;
                    typ.typenGruppe = "Decke";
                    typ.typenGruppe_en = "Floor";

                    // Layers come directly from the floor type.
                    List<WallLayer> floorLayers = RevitTCPServerPlugin.GetFloorLayersFromFloor(app, floorType);

                    List<GInfoFeld> felder = new List<GInfoFeld>();
                    // The name field is keyed FLOOR_TYPE_NAME, followed by numbered layer triples.
                    felder.Add(new GInfoFeld("FLOOR_TYPE_NAME", "Name", "Name", "FLOOR_TYPE_NAME", "STRING", 255, true, floorType.Name));
                    int i = 0;
                    // Field numbering restarts at 1 for each type, because i is declared inside
                    // the type loop.
                    foreach (WallLayer floorLayer in floorLayers)
                    {
                        i++;
                        int materialId = RevitTCPServerPlugin.GetMaterialID(app, floorLayer.csl);
                        felder.Add(new GInfoFeld("MATERIAL_ID_" + i, "Material-ID " + i, "Material Id " + i, "MATERIAL_ID_" + i, "INT", 0, true, materialId.ToString()));
                        double thisThicknessInMeters = floorLayer.GetThicknessInMeters();
                        felder.Add(new GInfoFeld("THICKNESS_" + i, "Stärke " + i, "Thickness " + i, "THICKNESS_" + i, "DOUBLE", 0, true, thisThicknessInMeters.ToString()));
                        RevitTCPServerPlugin.LayerFunction thisLayerFunction = RevitTCPServerPlugin.GetLayerFunctionFromLayer(floorLayer.csl);
                        felder.Add(new GInfoFeld("FUNCTION_ID_" + i, "Funktion " + i, "Function " + i, "FUNCTION_ID_" + i, "INT", 0, true, ((int)thisLayerFunction).ToString()));
                    }
                    typ.parameters = new GInfoFeld[felder.Count];
                    typ.parameters = felder.ToArray();
                    typenliste.Add(typ);
                }

                // The result holds one object per floor type, in collection order.
                RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_OUTPUT", "Element-Ausgabe", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0, app.ActiveUIDocument.Document.PathName);
                RevitTCPServerPlugin.result.GInfoTypenList = new GInfoCADObject[typenliste.Count];
                RevitTCPServerPlugin.result.GInfoTypenList = typenliste.ToArray();
                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.command = null;
                RevitTCPServerPlugin.isBusy = false;
            }
            catch (Exception e)
            {
                // Errors are logged and reported to the client with code -1.
                RevitTCPServerPlugin.Log("Error", e);
                RevitTCPServerPlugin.SendMessageToClient("Fehler beim Lesen der Deckentypen", -1);
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;
                RevitTCPServerPlugin.command = null;
            }

            // Shared reset after success or error.
            RevitTCPServerPlugin.isCompleted = true;
            RevitTCPServerPlugin.isBusy = false;
            RevitTCPServerPlugin.command = null;

        }

        #endregion

    }
}
