/*
 * Collects Revit rooms and hands them to RevitTCPServerPlugin.ExportRoomData for an HTML export,
 * inside one manual transaction. Rooms come from the active selection first; only when the
 * selection holds no room are all the document's placed rooms used instead. The file goes to the
 * user's Personal folder under the document title, and any error rolls the transaction back and is
 * logged.
 */
using System;
using System.Collections.Generic;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Selection;
using RevitObjects;
using System.IO;

namespace RevitTCPServerPlugin
{
    [Transaction(TransactionMode.Manual)]
    [Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)]
    public class Command_ExportFaces : Autodesk.Revit.UI.IExternalCommand
    {
        private UIApplication m_revit;
        private Document m_document;
        public Autodesk.Revit.UI.Result Execute(Autodesk.Revit.UI.ExternalCommandData revit, ref string message, Autodesk.Revit.DB.ElementSet elements)
        {
            m_revit = revit.Application;
            m_document = m_revit.ActiveUIDocument.Document;
            
            // Manual transaction mode means the command opens its own transaction; the whole
            // export runs inside it so that a failure can be rolled back in one step.
            Transaction transaction = new Transaction(m_document, "Export Rooms");
            List<Autodesk.Revit.DB.Architecture.Room> rooms = new List<Autodesk.Revit.DB.Architecture.Room>();
             
            try {
                transaction.Start();
                foreach (var element in RevitTCPServerPlugin.GetSelection(m_revit.ActiveUIDocument))
                {
                    if (element is Autodesk.Revit.DB.Architecture.Room)
                    {
                        var room = element as Autodesk.Revit.DB.Architecture.Room;
                        if (room != null)
                        {
                            rooms.Add(room);
                        }
                    }
                }
                // Fallback only when the selection yielded no room: rooms whose Location is null
                // are skipped here, while selected rooms are taken without that check.
                if(rooms.Count == 0)
                {
                    foreach(var element in RevitTCPServerPlugin.GetRooms(m_document))
                    {
                        var room = element as Autodesk.Revit.DB.Architecture.Room;
                        if(room != null && room.Location != null)
                        {
                            rooms.Add(room);
                        }
                    }

                }
                if(rooms.Count > 0)
                {
                    // For a document titled "Haus", the path is the Personal folder plus
                    // "Haus.html"; an existing file of that name is removed before the export.
                    string fileName = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), m_document.Title + ".html");
                    if (File.Exists(fileName))
                    {
                        File.Delete(fileName);
                    }
                    bool isAskForFacadeId = false;
                    bool isWithNames = true;
                    List<GInfoCADObject> gInfoTypenList = RevitTCPServerPlugin.ExportRoomData(m_revit, m_document, fileName, rooms, isWithNames, isAskForFacadeId);
                }
                transaction.Commit();
                
                return Autodesk.Revit.UI.Result.Succeeded;
            } catch (Exception ex) {
                transaction.RollBack();
                RevitTCPServerPlugin.Log("Error", ex);
                return Result.Failed;
            }
        }

    }
}
