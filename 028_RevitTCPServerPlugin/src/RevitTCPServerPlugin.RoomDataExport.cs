/*
 * Measures the wall surfaces and roof overlaps of Revit rooms and returns them as trees of
 * GInfoCADObject, one per room. ExportRoomData also builds an HTML table report. For each room it
 * takes the touching elements, extrudes the faces of solid-boundary walls, intersects them with
 * the room solid, triangulates the faces that result and sums the triangle areas in square metres.
 * Faces are split into plus and deduction totals by a material parameter. RoofRoomData intersects
 * each room solid with the roofs found for that room and sums the lower faces of each overlap.
 * Both methods rely on the partial class's helpers and on the shared mdMeterPerFeet factor.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Linq;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.UI;
using RevitObjects;
using System.IO;
using System.Security.Policy;
using System.Windows.Threading;
using System.Threading;
using System.Text;
using System.Drawing;
using System.Xml.Serialization;
using System.Xml;
using Autodesk.Revit.DB.ExtensibleStorage;
using System.Security.Cryptography;
using System.Windows.Forms;

namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : IExternalApplication
    {
        /// <summary>
        /// Returns one GInfoCADObject per room, in the order of rooms. Each room object has a child
        /// for every solid-boundary wall, and area fields on both room and walls. The HTML report
        /// is always built in memory. It is written to htmlTargetPath and opened only when
        /// writeReport is true. Images either go into the page inline or into a "_files" folder
        /// next to the page, as embedImageData decides.
        /// </summary>
        public static List<GInfoCADObject> ExportRoomData(UIApplication app, Document doc, string htmlTargetPath, List<Room> rooms, bool writeReport, bool embedImageData)
        {
            // With no report there is no image folder and localTargetPath stays empty, so images
            // are forced inline. Only the case where both flags are false is changed.
            if (!embedImageData && !writeReport)
                embedImageData = true;

            List<GInfoCADObject> roomObjects = new List<GInfoCADObject>();

            // The report is one table with five columns: room, touching element, sub-areas, area
            // formula and an empty column. Every row appended below keeps to that layout.
            StringBuilder sbHtml = new StringBuilder();
            sbHtml.AppendLine("<!DOCTYPE HTML PUBLIC \"-//W3C//DTD HTML 4.01//EN\" \"http://www.w3.org/TR/html4/loose.dtd\">");
            sbHtml.AppendLine("<html>");
            sbHtml.AppendLine("<head>");
            sbHtml.AppendLine("<title>" + doc.Title + "</title>");
            sbHtml.AppendLine("<style>");
            sbHtml.AppendLine("BODY, DIV, TD {font-size:8pt; font-family:arial;}");
            sbHtml.AppendLine("A:link, A:visited { color:#000000; font-weight: bold; text-decoration:none; }");
            sbHtml.AppendLine("A:hover, A:active { color:#000000; font-weight: bold; text-decoration:none; }");
            sbHtml.AppendLine(".titel { color:#FFCC00; font-size: 14pt; font-weight: bold; }");
            sbHtml.AppendLine("</style>");
            sbHtml.AppendLine("</head>");
            sbHtml.AppendLine("<body>");
            sbHtml.AppendLine("<table width=\"900\" border=\"2\" cellspacing=\"0\" cellpadding=\"1\">");
            sbHtml.AppendLine("<tr>");
            sbHtml.AppendLine("<td width=\"104\" >Raum</td>");
            sbHtml.AppendLine("<td width=\"104\" >Angrenzendes Element</td>");
            sbHtml.AppendLine("<td width=\"104\">Teilfl&auml;chen</td>");
            sbHtml.AppendLine("<td width=\"250\">Fl&auml;che</td>");
            sbHtml.AppendLine("<td width=\"104\"></td>");
            sbHtml.AppendLine("</tr>");

            // Grand totals over all rooms, in square metres. Plus and deduction areas are kept
            // apart until the net figure at the end.
            double mdSum = 0;
            double mdDeductionSum = 0;

            string localTargetPath = "";

            if (writeReport)
            {
                FileInfo targetFileInfo = new FileInfo(htmlTargetPath);
                String filenameonly = targetFileInfo.Name;
                // FileInfo.Name includes the extension, so "report.html" gives the image folder
                // "report.html_files" in the same directory.
                localTargetPath = Path.Combine(targetFileInfo.Directory.FullName, filenameonly + "_files");
                // Files from an earlier run are deleted one by one, then the folder itself.
                // Directory.Delete without the recursive flag throws if the folder still holds
                // subfolders.
                if (Directory.Exists(localTargetPath))
                {
                    DirectoryInfo imageOutputDirInfo = new DirectoryInfo(localTargetPath);
                    FileInfo[] files = imageOutputDirInfo.GetFiles();
                    foreach (FileInfo fileInfo in files)
                    {
                        fileInfo.Delete();
                    }
                    Directory.Delete(localTargetPath);
                }

                Directory.CreateDirectory(localTargetPath);

                // The old report is removed up front, so a failure later in the run leaves no
                // stale page at this path.
                if (File.Exists(htmlTargetPath))
                {
                    File.Delete(htmlTargetPath);
                }
            }

            // Windows, doors and phases are read once for the whole document and passed by ref for
            // each wall to GetElementsByBothWallAndRoom, which avoids reading them again per wall.
            List<FamilyInstance> windowAndDoorInstances = GetWindowsAndDoors(doc);
            List<Phase> phaseArray = GetPhases(doc);

            // roomCounter is part of every image id and file name, so images of different rooms
            // cannot collide on disk.
            int roomCounter = 0;
            double inclinationToUse = 1;

            // Every room adds a header row, a block of rows per touching element and two total
            // rows to the report, plus one entry to roomObjects.
            foreach (Room r in rooms)
            {
                String roomNameToDisplay = "";
                if (!String.IsNullOrEmpty(r.Number) && !String.IsNullOrEmpty(r.Number))
                {
                    // The number is replaced by a space and trailing blanks are trimmed. For
                    // example, Name "Office 12" with Number "12" gives "Office". Replace removes
                    // every occurrence, not just the trailing one.
                    roomNameToDisplay = r.Name.Replace(r.Number, " ").TrimEnd();
                }

                GInfoCADObject roomObject = new GInfoCADObject(r.Id.IntegerValue, r.UniqueId, "REVITDBROOM", "Raum", "Room", roomNameToDisplay);

                List<GInfoCADObject> touchingObjectsOnRoom = new List<GInfoCADObject>();


                sbHtml.AppendLine("<tr>");
                sbHtml.AppendLine("<td width=\"204\" >");
                // Thumbnail of the room for the first cell of the room's header row.
                Image roomImage = GetImageFromRoom(app, r, 90, 0, 75, 75, false, true, -1, null);

                // GetImageSourceTag returns the text that goes inside the img tag. The name is
                // used to tell the image apart when it is stored in localTargetPath.
                string imageSourceTarg = GetImageSourceTag(roomImage, embedImageData, localTargetPath, "RoomPic " + r.Id.IntegerValue);

                sbHtml.AppendLine("<img border=\"0\" id=\"RoomPic " + r.Id.IntegerValue + "\" " + imageSourceTarg + ">");
                sbHtml.AppendLine("<br/>");
                sbHtml.AppendLine("Name: " + r.Name + "<br/>");
                sbHtml.AppendLine("Nummer: " + r.Number + "<br/>");
                sbHtml.AppendLine("Id: " + r.Id.IntegerValue + "<br/>");
                sbHtml.AppendLine("</td>");
                sbHtml.AppendLine("<td width=\"104\" ></td>");
                sbHtml.AppendLine("<td width=\"104\"></td>");
                sbHtml.AppendLine("<td width=\"250\"></td>");
                sbHtml.AppendLine("<td></td>");
                sbHtml.AppendLine("</tr>");

                // Per-room totals. They are added to mdSum and mdDeductionSum once all touching
                // elements of the room are done.
                double mdSubSum = 0;
                double mdSubDeductionSum = 0;

                // Square 250 by 250 images are used for the face overviews and for each triangle.
                int widthOfTriangleImage = 250;
                int heightOfTriangleImage = widthOfTriangleImage;

                // The cast gives null when the room has no LocationPoint, and the point is then
                // left null. pLocationPoint and touchingRadius are not used further in this
                // method.
                XYZ pLocationPoint = (r.Location is LocationPoint) ? (r.Location as LocationPoint).Point : null;

                double touchingRadius = 3;

                Image roomImageSource;
                // Each TouchingElement carries the element, its picture and the boundary curves
                // along which it meets the room. The curves drive the face search below.
                List<TouchingElement> touchingElementsFromRoom = RevitTCPServerPlugin.GetTouchingElementsFromRoom(app, r, out roomImageSource, widthOfTriangleImage, widthOfTriangleImage);

                // The room solid is the body that every wall face extrusion is intersected with.
                // It is held in a one-item list so the intersection loop handles each room solid
                // the same way.
                Solid roomSolid = RevitTCPServerPlugin.GetSolidFromRoom(app, r);

                List<Solid> roomSolids = new List<Solid>();

                roomSolids.Add(roomSolid);

                // The index counts every touching element, walls or not, so the report ids show
                // the element's position in the touching list.
                int indexOfElementsFromRoom = 0;

                foreach (TouchingElement te in touchingElementsFromRoom)
                {
                    // Only walls that are solid boundaries get measured. Every other touching
                    // element gets a plain row with no area and no child object.
                    if (IsSolidBoundary(te.element) && te.element is Autodesk.Revit.DB.Wall)
                    {
                        Autodesk.Revit.DB.Wall wall = te.element as Autodesk.Revit.DB.Wall;

                        // The wall's location is taken as a LocationCurve, which is how walls are
                        // placed in Revit.
                        Autodesk.Revit.DB.Curve curve = (wall.Location as Autodesk.Revit.DB.LocationCurve).Curve;

                        GInfoCADObject wallRoomObject = new GInfoCADObject(wall.Id.IntegerValue, wall.UniqueId, "REVITDBWALL", "Wand", "Wall", wall.Name);

                        sbHtml.AppendLine("<tr>");
                        sbHtml.AppendLine("<td width=\"104\"></td>");
                        sbHtml.AppendLine("<td width=\"104\" >");

                        Image wallImage = te.image;
                        string imageSourceTar = GetImageSourceTag(wallImage, embedImageData, localTargetPath, "TouchingPic " + roomCounter + "_" + wall.Id.IntegerValue);

                        sbHtml.AppendLine("<img border=\"0\" id=\"WallPic " + wall.Id.IntegerValue + "\" " + imageSourceTar + ">");
                        sbHtml.AppendLine("<br/>");
                        sbHtml.AppendLine("Name: " + te.element.Name + "<br/>");
                        sbHtml.AppendLine("Id: " + te.element.Id.IntegerValue + "<br/>");
                        sbHtml.AppendLine("</td>");
                        sbHtml.AppendLine("<td></td>");
                        sbHtml.AppendLine("<td width=\"250\"></td>");
                        sbHtml.AppendLine("<td width=\"104\" ></td>");
                        sbHtml.AppendLine("</tr>");

                        List<Autodesk.Revit.DB.PlanarFace> faceList = new List<PlanarFace>();
                        List<Autodesk.Revit.DB.PlanarFace> faceListLargestBeforeIntersect = new List<PlanarFace>();

                        if (faceList.Count == 0)
                        {
                            // Faces are collected for each boundary curve the wall shares with the
                            // room, so a wall that meets the room along two segments contributes
                            // faces for both.
                            foreach (Curve c in te.curves)
                            {
                                faceList.AddRange(GetFacesFromCurvedElement(app, wall, c, true, roomSolid, out faceListLargestBeforeIntersect));
                            }
                        }

                        List<Autodesk.Revit.DB.PlanarFace> faceListPlus = new List<PlanarFace>();
                        List<Autodesk.Revit.DB.PlanarFace> faceListMinus = new List<PlanarFace>();

                        foreach (PlanarFace face in faceList)
                        {
                            // A face counts as a deduction only when its material, or that
                            // material's aspect, has a SubtractFromWallFace parameter whose
                            // integer value is 1. A missing material, a missing parameter or any
                            // other value counts the face as plus.
                            bool isDeduction = false;
                            Material faceMaterial = GetMaterialFromFace(app, doc, wall, face);
                            if (faceMaterial != null)
                            {
                                Parameter subtractParameter = GetParameterFromMaterialOrFromItsAspect(faceMaterial, "SubtractFromWallFace");
                                if (subtractParameter != null)
                                {
                                    isDeduction = subtractParameter.AsInteger() == 1;
                                }
                            }

                            // The face is extruded into a solid so it can be intersected with the
                            // room volume. When no extrusion is made, the face adds nothing to
                            // either list.
                            Solid faceExtrusion = GetExtrusion(app, face, inclinationToUse, false);
                            if (faceExtrusion != null)
                            {
                                foreach (Solid solidRoom in roomSolids)
                                {
                                    Solid intersected = null;

                                    // A failing Boolean operation is logged and leaves intersected
                                    // null, so only this face and room solid pair is skipped and
                                    // the export goes on.
                                    try
                                    {
                                        intersected = BooleanOperationsUtils.ExecuteBooleanOperation(solidRoom, faceExtrusion, BooleanOperationsType.Intersect);
                                    }
                                    catch (Exception xe)
                                    {
                                        Log("Error when performing BooleanOperationsUtils.ExecuteBooleanOperation on room: " + r.Id.IntegerValue + " and wall: " + wall.Id.IntegerValue, xe);
                                    }

                                    if (intersected != null)
                                    {
                                        // The face centre is passed with the intersection solid so
                                        // GetResultingFaces can pick the faces that belong to this
                                        // wall face out of the intersection.
                                        XYZ centerOfFace = GetCenterOfFace(app, face);
                                        List<PlanarFace> resultingFaces = GetResultingFaces(app, intersected, face, centerOfFace);
                                        foreach (PlanarFace resultingFace in resultingFaces)
                                        {
                                            if (resultingFace != null)
                                            {
                                                if (isDeduction)
                                                {
                                                    faceListMinus.Add(resultingFace);
                                                }
                                                else
                                                {
                                                    faceListPlus.Add(resultingFace);
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }

                        int faceCounter = 0;

                        sbHtml.AppendLine("<tr><td width=\"104\"></td><td colspan=\"4\">Raumseiten</td></tr>");

                        double mdThisTouchSum = 0;
                        double mdThisTouchDeductionSum = 0;

                        // Plus faces are turned into a single 2D triangle group. Each triangle
                        // gets its own row, and its area goes into mdThisTouchSum.
                        if (faceListPlus.Count > 0)
                        {
                            TriangleGroup2D triangleGroup2DFromFaceList = GetTriangleGroup2DFromFaceList(app, faceListPlus, false);

                            if (triangleGroup2DFromFaceList != null)
                            {
                                // Sorting fixes the triangle order before any image is made, so
                                // index f1 in GetImage refers to the same triangle as the row
                                // being written.
                                triangleGroup2DFromFaceList.Sort();

                                // Passing -1 draws the whole group for the overview row. The loop
                                // below passes the triangle index f1 instead.
                                Image faceImage = triangleGroup2DFromFaceList.GetImage(heightOfTriangleImage, heightOfTriangleImage, -1, false);

                                sbHtml.AppendLine("<tr>");
                                sbHtml.AppendLine("<td width=\"104\"></td>");
                                sbHtml.AppendLine("<td width=\"104\" >");

                                // The id joins room counter, element index, face counter and wall
                                // id, and ends in "_plus" or "_minus", so the plus and deduction
                                // images of one wall get different names.
                                string faceImageSource = GetImageSourceTag(faceImage, embedImageData, localTargetPath, "Room_" + roomCounter + "_Wall_" + indexOfElementsFromRoom + "_Face_" + faceCounter + "_SubFace_" + te.element.Id.IntegerValue + "_plus");
                                sbHtml.AppendLine("<img border=\"0\" id=\"Room_" + roomCounter + "_Wall_" + indexOfElementsFromRoom + "_Face_" + faceCounter + "_SubFace_" + te.element.Id.IntegerValue + "_plus\" " + faceImageSource + ">");
                                sbHtml.AppendLine("</td>");
                                sbHtml.AppendLine("<td width=\"250\">Id: " + (faceCounter + 1) + "</td>");
                                sbHtml.AppendLine("<td width=\"104\" ></td>");
                                sbHtml.AppendLine("<td width=\"104\" ></td>");
                                sbHtml.AppendLine("</tr>");

                                sbHtml.AppendLine("<tr><td width=\"104\"></td><td colspan=\"4\">Teilflaechen</td></tr>");

                                int f1 = 0;

                                foreach (Triangle2D tri2D in triangleGroup2DFromFaceList.Triangles)
                                {
                                    Image tri2DImage = triangleGroup2DFromFaceList.GetImage(widthOfTriangleImage, widthOfTriangleImage, f1, false);

                                    sbHtml.AppendLine("<tr>");
                                    sbHtml.AppendLine("<td width=\"104\"></td>");
                                    sbHtml.AppendLine("<td width=\"104\" >");

                                    string tri2DImageSource = GetImageSourceTag(tri2DImage, embedImageData, localTargetPath, "Room_" + roomCounter + "_Wall_" + indexOfElementsFromRoom + "_Face_" + faceCounter + "_SubFace_" + f1 + "_" + te.element.Id.IntegerValue + "_" + te.element.Id.IntegerValue + "_plus");
                                    sbHtml.AppendLine("<img border=\"0\" id=\"Room_" + roomCounter + "_Wall_" + indexOfElementsFromRoom + "_Face_" + faceCounter + "_SubFace_" + f1 + "_" + te.element.Id.IntegerValue + "_" + te.element.Id.IntegerValue + "_plus\" " + tri2DImageSource + ">");
                                    sbHtml.AppendLine("</td>");
                                    sbHtml.AppendLine("<td width=\"104\" >");

                                    double mdWidth;
                                    double mdHeight;
                                    // Besides the image, this call returns the triangle's base and
                                    // height in feet through the out parameters. These feed the
                                    // area formula.
                                    Image tri2DImageExport = tri2D.GetImage(widthOfTriangleImage, widthOfTriangleImage, out mdWidth, out mdHeight);

                                    string tri2DImageSourceExport = GetImageSourceTag(tri2DImageExport, embedImageData, localTargetPath, "Room_" + roomCounter + "_Wall_" + indexOfElementsFromRoom + "_Face_" + faceCounter + "_SubFace_x_" + f1 + "_" + te.element.Id.IntegerValue + "_plus");
                                    sbHtml.AppendLine("<img border=\"0\" id=\"Room_" + roomCounter + "_Wall_" + indexOfElementsFromRoom + "_Face_" + faceCounter + "_SubFace_" + f1 + "_" + te.element.Id.IntegerValue + "_" + te.element.Id.IntegerValue + "_plus\" " + tri2DImageSourceExport + ">");
                                    sbHtml.AppendLine("</td>");

                                    // Triangle area is base times height over two, each side
                                    // converted to metres first. If mdMeterPerFeet is 0.3048, a 10
                                    // ft by 4 ft triangle gives 3.048 m × 1.2192 m / 2 ≈ 1.858 m².
                                    var d = mdWidth * mdMeterPerFeet * mdHeight * mdMeterPerFeet / 2;


                                    mdThisTouchSum += d;
                                    sbHtml.AppendLine("<td width=\"250\">Fl&auml;che = (b x h) : 2 <br/><br/>(" + Format(mdWidth * mdMeterPerFeet) + " m x " + Format(mdHeight * mdMeterPerFeet) + " m):2=<br/><br/>" + Format(d) + " m&sup2;</td>");
                                    sbHtml.AppendLine("<td width=\"104\" ></td>");
                                    sbHtml.AppendLine("</tr>");
                                    f1++;
                                }

                                // The wall's plus total goes into the room total only when a
                                // triangle group was built. When GetTriangleGroup2DFromFaceList
                                // returns null, the faces add nothing.
                                mdSubSum += mdThisTouchSum;

                                sbHtml.AppendLine("<tr><td colspan=\"2\"></td><td width=\"104\">Summe Raumseite</td><td width=\"104\">" + Format(mdThisTouchSum) + " m&sup2;</td><td width=\"104\"></td></tr>");
                            }
                        }

                        // Mirror of the plus branch for deduction faces. Images get the "_minus"
                        // suffix and the areas go into mdThisTouchDeductionSum and then into the
                        // room's deduction total.
                        if (faceListMinus.Count > 0)
                        {
                            TriangleGroup2D triangleGroup2DFromFaceList = GetTriangleGroup2DFromFaceList(app, faceListMinus, false);

                            if (triangleGroup2DFromFaceList != null)
                            {
                                triangleGroup2DFromFaceList.Sort();

                                Image faceImage = triangleGroup2DFromFaceList.GetImage(heightOfTriangleImage, heightOfTriangleImage, -1, false);

                                sbHtml.AppendLine("<tr>");
                                sbHtml.AppendLine("<td width=\"104\"></td>");
                                sbHtml.AppendLine("<td width=\"104\" >");

                                string faceImageSource = GetImageSourceTag(faceImage, embedImageData, localTargetPath, "Room_" + roomCounter + "_Wall_" + indexOfElementsFromRoom + "_Face_" + faceCounter + "_SubFace_" + te.element.Id.IntegerValue + "_minus");
                                sbHtml.AppendLine("<img border=\"0\" id=\"Room_" + roomCounter + "_Wall_" + indexOfElementsFromRoom + "_Face_" + faceCounter + "_SubFace_" + te.element.Id.IntegerValue + "_minus\" " + faceImageSource + ">");
                                sbHtml.AppendLine("</td>");
                                sbHtml.AppendLine("<td width=\"250\">Id: " + (faceCounter + 1) + "</td>");
                                sbHtml.AppendLine("<td width=\"104\" ></td>");
                                sbHtml.AppendLine("<td width=\"104\" ></td>");
                                sbHtml.AppendLine("</tr>");

                                int f1 = 0;

                                foreach (Triangle2D tri2D in triangleGroup2DFromFaceList.Triangles)
                                {
                                    Image tri2DImage = triangleGroup2DFromFaceList.GetImage(widthOfTriangleImage, widthOfTriangleImage, f1, false);

                                    sbHtml.AppendLine("<tr>");
                                    sbHtml.AppendLine("<td width=\"104\"></td>");
                                    sbHtml.AppendLine("<td width=\"104\" >");

                                    string tri2DImageSource = GetImageSourceTag(tri2DImage, embedImageData, localTargetPath, "Room_" + roomCounter + "_Wall_" + indexOfElementsFromRoom + "_Face_" + faceCounter + "_SubFace_" + f1 + "_" + te.element.Id.IntegerValue + "_" + te.element.Id.IntegerValue + "_minus");
                                    sbHtml.AppendLine("<img border=\"0\" id=\"Room_" + roomCounter + "_Wall_" + indexOfElementsFromRoom + "_Face_" + faceCounter + "_SubFace_" + f1 + "_" + te.element.Id.IntegerValue + "_" + te.element.Id.IntegerValue + "_minus\" " + tri2DImageSource + ">");
                                    sbHtml.AppendLine("</td>");
                                    sbHtml.AppendLine("<td width=\"104\" >");

                                    double mdWidth;
                                    double mdHeight;
                                    Image tri2DImageExport = tri2D.GetImage(widthOfTriangleImage, widthOfTriangleImage, out mdWidth, out mdHeight);

                                    string tri2DImageSourceExport = GetImageSourceTag(tri2DImageExport, embedImageData, localTargetPath, "Room_" + roomCounter + "_Wall_" + indexOfElementsFromRoom + "_Face_" + faceCounter + "_SubFace_x_" + f1 + "_" + te.element.Id.IntegerValue + "_minus");
                                    sbHtml.AppendLine("<img border=\"0\" id=\"Room_" + roomCounter + "_Wall_" + indexOfElementsFromRoom + "_Face_" + faceCounter + "_SubFace_" + f1 + "_" + te.element.Id.IntegerValue + "_" + te.element.Id.IntegerValue + "_minus\" " + tri2DImageSourceExport + ">");
                                    sbHtml.AppendLine("</td>");

                                    // Same triangle area formula as the plus branch, in square
                                    // metres.
                                    var d = mdWidth * mdMeterPerFeet * mdHeight * mdMeterPerFeet / 2;

                                    mdThisTouchDeductionSum += d;

                                    sbHtml.AppendLine("<td width=\"250\">Fl&auml;che = (b x h) : 2 <br/><br/>(" + Format(mdWidth * mdMeterPerFeet) + " m x " + Format(mdHeight * mdMeterPerFeet) + " m):2=<br/><br/>" + Format(d) + " m&sup2;</td>");
                                    sbHtml.AppendLine("<td width=\"104\" ></td>");
                                    sbHtml.AppendLine("</tr>");
                                    f1++;
                                }

                                mdSubDeductionSum += mdThisTouchDeductionSum;

                                sbHtml.AppendLine("<tr><td colspan=\"2\"></td></td><td width=\"104\">Abzuege Summe Raumseite</td><td width=\"104\">" + Format(mdThisTouchDeductionSum) + " m&sup2;</td><td width=\"104\"></td></tr>");
                            }
                        }

                        // Each wall child gets its plus and deduction side totals as formatted
                        // strings. The values are 0 when a list was empty or no triangle group was
                        // built.
                        List<GInfoFeld> gInfoFelds = new List<GInfoFeld>();

                        gInfoFelds.Add(new GInfoFeld("AREA_WALL_SIDE_SUM", "Summe Raumseite", "Sum room side",
                        "AREA_WALL_SIDE_SUM", "double", 0, true, Format(mdThisTouchSum)));

                        gInfoFelds.Add(new GInfoFeld("AREA_WALL_SIDE_SUM_DEDUCTION", "Abzuege Summe Raumseite", "Deduction sum room side",
                        "AREA_WALL_SIDE_SUM_DEDUCTION", "double", 0, true, Format(mdThisTouchDeductionSum)));

                        // Windows and doors that belong to both this wall and this room are listed
                        // on the wall object as one string field. The field is added only when
                        // there is at least one.
                        List<FamilyInstance> windowAndDoorsAndRoom = RevitTCPServerPlugin.GetElementsByBothWallAndRoom(r.Id, te.element.Id, ref windowAndDoorInstances, ref phaseArray);

                        if (windowAndDoorsAndRoom.Count > 0)
                        {
                            gInfoFelds.Add(new GInfoFeld("ROOM_WALL_OPENINGS", "Oeffnungen in angrenzender Wand und in Raum", "Openings in both touching wall and room", "ROOM_WALL_OPENINGS", "STRING", 255, true, GetList(ref windowAndDoorsAndRoom)));
                        }

                        if (gInfoFelds.Count > 0)
                        {
                            wallRoomObject.parameters = new GInfoFeld[gInfoFelds.Count];
                            wallRoomObject.parameters = gInfoFelds.ToArray();
                        }

                        // The wall object becomes a child of the room only for solid-boundary
                        // walls. Other touching elements appear in the report alone.
                        touchingObjectsOnRoom.Add(wallRoomObject);
                    }
                    else
                    {
                        sbHtml.AppendLine("<tr>");
                        sbHtml.AppendLine("<td width=\"104\"></td>");
                        sbHtml.AppendLine("<td width=\"104\" >");

                        // A touching element with no element still gets a row, with an empty cell
                        // in place of the picture and details.
                        if (te.element != null)
                        {
                            Image wallImage = te.image;
                            string imageSourceTar = GetImageSourceTag(wallImage, embedImageData, localTargetPath, "TouchingPic " + roomCounter + "_" + te.element.Id.IntegerValue);

                            sbHtml.AppendLine("<img border=\"0\" id=\"WallPic " + te.element.Id.IntegerValue + "\" " + imageSourceTar + ">");
                            sbHtml.AppendLine("<br/>");
                            sbHtml.AppendLine("Name: " + te.element.Name + "<br/>");
                            sbHtml.AppendLine("Id: " + te.element.Id.IntegerValue + "<br/>");
                        }

                        sbHtml.AppendLine("</td>");
                        sbHtml.AppendLine("<td></td>");
                        sbHtml.AppendLine("<td width=\"250\"></td>");
                        sbHtml.AppendLine("<td width=\"104\" ></td>");
                        sbHtml.AppendLine("</tr>");
                    }

                    // Incremented after both branches, so walls and non-walls share one running
                    // index.
                    indexOfElementsFromRoom++;
                }

                // children is set only when the room has at least one measured wall. Otherwise it
                // keeps whatever the GInfoCADObject constructor leaves there.
                if (touchingObjectsOnRoom.Count > 0)
                {
                    roomObject.children = new GInfoCADObject[touchingObjectsOnRoom.Count];
                    roomObject.children = touchingObjectsOnRoom.ToArray();
                }

                // The room's totals go into the grand totals before the room's summary rows are
                // written.
                mdSum += mdSubSum;
                mdDeductionSum += mdSubDeductionSum;

                sbHtml.AppendLine("<tr><td colspan=\"2\"></td></td><td width=\"104\">Summe Raum</td><td width=\"104\">" + Format(mdSubSum) + " m&sup2;</td><td width=\"104\"></td></tr>");
                sbHtml.AppendLine("<tr><td colspan=\"2\"></td></td><td width=\"104\">Abzuege Summe Raum</td><td width=\"104\">" + Format(mdSubDeductionSum) + " m&sup2;</td><td width=\"104\"></td></tr>");

                List<GInfoFeld> gInfoFeldsRoom = new List<GInfoFeld>();

                // The room-level fields hold the sum over all its walls of the plus and deduction
                // areas. The net value is not stored per room.
                gInfoFeldsRoom.Add(new GInfoFeld("AREA_WALL_SUM", "Summe Raum", "Sum room side",
                    "AREA_WALL_SUM", "double", 0, true, Format(mdSubSum)));

                gInfoFeldsRoom.Add(new GInfoFeld("AREA_WALL_SUM_DEDUCTION", "Abzuege Summe Raum", "Deduction sum room side",
                    "AREA_WALL_SUM_DEDUCTION", "double", 0, true, Format(mdSubDeductionSum)));

                if (gInfoFeldsRoom.Count > 0)
                {
                    roomObject.parameters = new GInfoFeld[gInfoFeldsRoom.Count];
                    roomObject.parameters = gInfoFeldsRoom.ToArray();
                }

                roomObjects.Add(roomObject);

                roomCounter++;
            }

            sbHtml.AppendLine("<tr><td colspan=\"2\"></td></td><td width=\"104\">Summe</td><td width=\"104\">" + Format(mdSum) + " m&sup2;</td><td width=\"104\"></td></tr>");
            sbHtml.AppendLine("<tr><td colspan=\"2\"></td></td><td width=\"104\">Abzuege Summe</td><td width=\"104\">" + Format(mdDeductionSum) + " m&sup2;</td><td width=\"104\"></td></tr>");
            // The net total is plus minus deductions. For example, 52.40 m² of wall sides with
            // 6.10 m² of deductions gives 46.30 m².
            sbHtml.AppendLine("<tr><td colspan=\"2\"></td></td><td width=\"104\">Gesamtsumme</td><td width=\"104\">" + Format(mdSum - mdDeductionSum) + " m&sup2;</td><td width=\"104\"></td></tr>");

            sbHtml.AppendLine("</table>");
            sbHtml.AppendLine("<body>");
            sbHtml.AppendLine("<html>");

            if (writeReport)
            {
                // The page is written in a single Write call and the writer is closed before the
                // file is checked or opened.
                TextWriter tw = new StreamWriter(htmlTargetPath);
                tw.Write(sbHtml.ToString());
                tw.Close();

                // After a half-second pause the file is opened with the program the system links
                // to its type, but only if it exists.
                System.Threading.Thread.Sleep(500);

                if (File.Exists(htmlTargetPath))
                {
                    System.Diagnostics.Process.Start(htmlTargetPath);
                }
            }

            return roomObjects;
        }

        /// <summary>
        /// Returns one GInfoCADObject per room holding the area where roofs overlap the room. There
        /// is one child per roof overlap and a room-wide total, both in square metres. v3d is the
        /// view used for the room's bounding box and for finding the roofs.
        /// </summary>
        public static List<GInfoCADObject> RoofRoomData(UIApplication app, Document doc, List<Room> rooms, View3D v3d)
        {
            List<GInfoCADObject> roomObjects = new List<GInfoCADObject>();

            foreach (var item in rooms)
            {
                // When item.Number is null or empty, the name is used as it is.
                var roomNameToDisplayInner = String.IsNullOrEmpty(item.Number) ? item.Name : item.Name.Replace(item.Number, " ").TrimEnd();

                GInfoCADObject roomObject = new GInfoCADObject(item.Id.IntegerValue, item.UniqueId, "REVITDBROOM", "Raum", "Room", roomNameToDisplayInner);

                double cummulativeOutsizeSum = 0;

                List<GInfoCADObject> roofObjectsOnRoom = new List<GInfoCADObject>();

                // The room solid is intersected with each roof solid. The one-item list keeps the
                // same loop shape as the wall export.
                Solid roomSolid = GetSolidFromRoom(app, item);

                List<Solid> roomSolids = new List<Solid>();

                roomSolids.Add(roomSolid);

                // The height of the room's bounding box in this view, Max.Z minus Min.Z, is passed
                // to GetRoofsByRoom together with the room.
                BoundingBoxXYZ pBoundingBoxXYZ = item.get_BoundingBox(v3d);

                var roomHeight = pBoundingBoxXYZ.Max.Z - pBoundingBoxXYZ.Min.Z;

                List<RoofBase> roarArray = GetRoofsByRoom(app, doc, item, roomHeight, v3d);

                List<Solid> roarSolids = new List<Solid>();

                // One solid is added per roof, in order, so an index into roarSolids also points
                // to the matching roof in roarArray. The counter below depends on that.
                foreach (RoofBase ro in roarArray)
                {
                    Solid roofSolid = GetSolidFromRoof(app, ro);

                    roarSolids.Add(roofSolid);
                }

                int counter = 0;

                foreach (Solid s in roarSolids)
                {
                    foreach (Solid solidRoom in roomSolids)
                    {
                        Solid intersect = null;

                        // A failing intersection is logged with the room and roof ids and leaves
                        // intersect null, so that roof is skipped for this room.
                        try
                        {
                            intersect = BooleanOperationsUtils.ExecuteBooleanOperation(solidRoom, s, BooleanOperationsType.Intersect);
                        }
                        catch (Exception e)
                        {
                            Log("Error when performing BooleanOperationsUtils.ExecuteBooleanOperation on room: " + item.Id.IntegerValue + " and roof: " + roarArray[counter].Id.IntegerValue, e);
                        }

                        if (intersect != null)
                        {
                            // Only the lower faces of the overlap solid are measured.
                            List<PlanarFace> pfArray = GetLowerFacesFromSolid(app, intersect);

                            if (pfArray.Count > 0)
                            {
                                double mdRoofSum = 0;

                                // Face areas are in Revit's internal square feet. They are
                                // converted by the square of mdMeterPerFeet, so 100 ft² with a
                                // factor of 0.3048 gives about 9.29 m².
                                foreach (PlanarFace face in pfArray)
                                {
                                    mdRoofSum += face.Area;
                                }

                                // A roof child is made only when its overlap has at least one
                                // lower face. A roof that touches nothing adds neither a child nor
                                // any area.
                                GInfoCADObject roofCADObject = new GInfoCADObject(roarArray[counter].Id.IntegerValue, roarArray[counter].UniqueId, "REVITDBROOF", "Dach", "Roof", roarArray[counter].Name);
                                roofCADObject.parameters = new GInfoFeld[1];
                                roofCADObject.parameters[0] = new GInfoFeld("ROOM_SINGLE_ROOF_INSERSECTION_SUM", "Summe Überschneidung Raum einzelnes Dach", "Sum intersection room single roof",
                                                "ROOM_SINGLE_ROOF_INSERSECTION_SUM", "double", 0, true, Format(mdRoofSum * mdMeterPerFeet * mdMeterPerFeet));

                                roofObjectsOnRoom.Add(roofCADObject);

                                // The room total is kept in square feet and converted once when
                                // the room field is written.
                                cummulativeOutsizeSum += mdRoofSum;
                            }
                        }
                    }

                    counter++;
                }

                if (roofObjectsOnRoom.Count > 0)
                {
                    roomObject.children = new GInfoCADObject[roofObjectsOnRoom.Count];
                    roomObject.children = roofObjectsOnRoom.ToArray();
                }

                // The room always gets its all-roofs field, with 0 when no roof overlapped.
                // children is set only when there is at least one roof child.
                roomObject.parameters = new GInfoFeld[1];
                roomObject.parameters[0] = new GInfoFeld("ROOM_ALL_ROOFS_INSERSECTION_SUM", "Summe Überschneidung Raum alle Dächer", "Sum intersection room all roofs",
                                    "ROOM_ALL_ROOFS_INSERSECTION_SUM", "double", 0, true, Format(cummulativeOutsizeSum * mdMeterPerFeet * mdMeterPerFeet));

                roomObjects.Add(roomObject);
            }

            return roomObjects;
        }
    }
}
