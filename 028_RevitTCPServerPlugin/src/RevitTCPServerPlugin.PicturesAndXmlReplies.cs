/*
 * Turns Revit elements and views into pictures, and model data into XML reply strings, with
 * geometry and lookup helpers alongside. A picture comes either from exporting the current view
 * after a room is selected and shown, or from the element type's preview bitmap saved as JPEG; the
 * file is then read back as Base64 text. XML replies use XmlSerializer for small object trees, and
 * hand-written markup plus per-object serialization for larger ones. Point-in-area tests flatten
 * an area's boundary loops into one curve array and count where eight rays cross it. Window
 * capture copies a view window's pixels through GDI calls and shows two captures in an overlay
 * dialog.
 */
using System;
using System.Windows.Forms;
using Autodesk.Revit.UI;
using Autodesk.Revit.Attributes;
using System.IO;
using System.Threading;
using System.Collections;
using System.Xml;
using System.Xml.Serialization;
using System.Text;
using System.Drawing.Imaging;

using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.DB.Electrical;
using Autodesk.Revit.DB.Plumbing;
using Autodesk.Revit.DB.ExtensibleStorage;
using Autodesk.Revit.DB.Architecture;
using System.Collections.Generic;

namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : IExternalApplication
    {
        /// <summary>
        /// Exports the current view after selecting and showing the given element, and returns true
        /// only when ExportImage returned without throwing. It returns false without touching
        /// windowCloserIsActive when there is no active UI document, and also returns false when
        /// command is null or the element has no Location.
        /// </summary>
        public static bool ShowRoomAndSavePicture(UIApplication app, Element room, string pictureTargetFilePath, int size)
        {
            bool saved = false;
            if (app.ActiveUIDocument != null)
            {
                try
                {
                    // The flag is set for the whole export and reset on both the normal path and
                    // the outer catch, so it does not stay true after this method returns.
                    windowCloserIsActive = true;
                    if (command != null)
                    {
                        // The selection is emptied first so that only the element chosen by
                        // SetSelection below is selected when the view is shown and exported.
                        app.ActiveUIDocument.Selection.SetElementIds(new List<ElementId>());
                        if (room.Location != null)
                        {
                            // Any earlier file at the target path is removed before exporting; a
                            // failed delete is only logged, and the export is still attempted.
                            if (File.Exists(pictureTargetFilePath))
                            {
                                try
                                {
                                    File.Delete(pictureTargetFilePath);
                                }
                                catch (Exception ex)
                                {
                                    Log("Error", ex);
                                }
                            }
                            SetSelection(app.ActiveUIDocument, room);
                            app.ActiveUIDocument.ShowElements(room);

                            // Export settings: the current view only, at 150 DPI, fitted
                            // horizontally so the image width is the requested pixel size;
                            // hidden-line and wireframe views are written as lossless JPEG.
                            ImageExportOptions options = new ImageExportOptions();
                            options.FilePath = pictureTargetFilePath;
                            options.ExportRange = ExportRange.CurrentView;
                            options.ImageResolution = ImageResolution.DPI_150;
                            options.ZoomType = ZoomFitType.FitToPage;
                            options.FitDirection = FitDirectionType.Horizontal;
                            options.PixelSize = size;
                            options.HLRandWFViewsFileType = ImageFileType.JPEGLossless;
                            try
                            {
                                // saved becomes true only if this call returns; an export
                                // exception is logged and leaves saved false.
                                app.ActiveUIDocument.Document.ExportImage(options);
                                saved = true;
                            }
                            catch (Exception ex)
                            {
                                Log("Error", ex);
                            }
                        }
                    }
                    windowCloserIsActive = false;
                }
                catch (Exception ex)
                {
                    Log("Error", ex);
                    windowCloserIsActive = false;
                }
            }
            return saved;
        }

        /// <summary>
        /// Produces Base64 text of a 512-pixel project picture, or an empty string when
        /// SaveProjectPicture reports failure. Exceptions from reading the file back are not caught
        /// here.
        /// </summary>
        public static string GetPictureDataFromRevitDocument(UIApplication app, string pictureTargetFilePath)
        {
            string pictureData = "";
            bool saved = SaveProjectPicture(app, pictureTargetFilePath, 512);
            if (saved)
            {
                pictureData = convertFileToBase64String(pictureTargetFilePath);
            }
            return pictureData;
        }

        /// <summary>
        /// Produces Base64 text of a picture for one element, or an empty string when no picture
        /// was saved. Rooms, and elements whose category id equals the fixed value below, go
        /// through the view export; every other element uses its type's preview bitmap. Unlike
        /// CreatePictureFromRevitElement, there is no view-export fallback when the preview is
        /// null, and the target directory is not created.
        /// </summary>
        public static string GetPictureDataFromRevitElement(UIApplication app, Element revelm, string pictureTargetFilePath)
        {
            string pictureData = "";
            int size = defaultPictureExportSize;
            bool saved = false;
            // The category id check also sends elements that are not Room objects down the view
            // export path, as long as their category carries this id.
            if (revelm is Autodesk.Revit.DB.Architecture.Room || revelm.Category.Id.IntegerValue == -2000120)
            {
                saved = ShowRoomAndSavePicture(app, revelm, pictureTargetFilePath, size);
            }
            else
            {
                // The picture comes from the element's type, so elements whose type cannot be
                // loaded or is not an ElementType get no picture, and the result stays empty.
                ElementId typeId = revelm.GetTypeId();
                if (typeId != null)
                {
                    Element typeElement = GetElement(app.ActiveUIDocument.Document, typeId);
                    if (typeElement != null)
                    {
                        ElementType elementType = typeElement as ElementType;
                        if (elementType != null)
                        {
                            // Asks for a square preview of defaultPictureExportSize on each side;
                            // a null preview means nothing is written.
                            System.Drawing.Bitmap preview = elementType.GetPreviewImage(new System.Drawing.Size(size, size));
                            if (preview != null)
                            {
                                if (File.Exists(pictureTargetFilePath))
                                {
                                    try
                                    {
                                        File.Delete(pictureTargetFilePath);
                                    }
                                    catch (Exception ex)
                                    {
                                        Log("Error", ex);
                                    }
                                }
                                // One encoder parameter, quality 100, passed to the JPEG codec
                                // found by MIME type.
                                EncoderParameter quality = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 100L);
                                ImageCodecInfo jpegCodec = GetEncoderInfo("image/jpeg");
                                EncoderParameters encoderParameters = new EncoderParameters(1);
                                encoderParameters.Param[0] = quality;
                                try
                                {
                                    preview.Save(pictureTargetFilePath, jpegCodec, encoderParameters);
                                    saved = true;
                                }
                                catch (Exception ex)
                                {
                                    Log("Error", ex);
                                }
                            }
                        }
                    }
                }
            }
            if (saved)
            {
                pictureData = convertFileToBase64String(pictureTargetFilePath);
            }
            return pictureData;
        }

        /// <summary>
        /// Makes a value usable inside a double-quoted XML attribute: null gives an empty string,
        /// otherwise ToString() is passed through SecurityElement.Escape, which replaces &lt;,
        /// &gt;, &amp;, " and ' with entity references.
        /// </summary>
        private static string EscapeAttribute(object value)
        {
            return value == null ? "" : System.Security.SecurityElement.Escape(value.ToString());
        }

        /// <summary>
        /// Reads the whole file into memory and returns its Base64 form; a missing or locked file
        /// makes ReadAllBytes throw to the caller.
        /// </summary>
        private static string convertFileToBase64String(string strFilePath)
        {
            byte[] fileBytes = File.ReadAllBytes(strFilePath);
            return Convert.ToBase64String(fileBytes);
        }

        /// <summary>
        /// Writes a picture of the element to the given path and returns whether it was saved. The
        /// target directory is created first if needed; if that fails, nothing else is tried. Rooms
        /// use the view export; other elements use their type's preview image, and fall back to the
        /// view export when the preview is null.
        /// </summary>
        public static bool CreatePictureFromRevitElement(UIApplication app, Element revelm, string pictureTargetFilePath)
        {
            int size = defaultPictureExportSize;
            bool saved = false;
            bool directoryReady = true;
            // Only the directory part of the path is checked; the file itself is handled by the
            // delete and save steps further down.
            DirectoryInfo targetDirectory = new FileInfo(pictureTargetFilePath).Directory;
            if (!targetDirectory.Exists)
            {
                directoryReady = false;
                try
                {
                    Directory.CreateDirectory(targetDirectory.FullName);
                    directoryReady = true;
                }
                catch (Exception ex)
                {
                    Log("Error", ex);
                }
            }
            if (directoryReady)
            {
                // Only a Room instance takes the view export path here; the category id test used
                // in GetPictureDataFromRevitElement is not applied.
                Autodesk.Revit.DB.Architecture.Room room = revelm as Autodesk.Revit.DB.Architecture.Room;
                if (room != null)
                {
                    saved = ShowRoomAndSavePicture(app, room, pictureTargetFilePath, size);
                }
                else
                {
                    ElementId typeId = revelm.GetTypeId();
                    if (typeId != null)
                    {
                        Element typeElement = GetElement(app.ActiveUIDocument.Document, typeId);
                        if (typeElement != null)
                        {
                            ElementType elementType = typeElement as ElementType;
                            if (elementType != null)
                            {
                                System.Drawing.Bitmap preview = elementType.GetPreviewImage(new System.Drawing.Size(size, size));
                                if (preview != null)
                                {
                                    if (File.Exists(pictureTargetFilePath))
                                    {
                                        try
                                        {
                                            File.Delete(pictureTargetFilePath);
                                        }
                                        catch (Exception ex)
                                        {
                                            Log("Error", ex);
                                        }
                                    }
                                    EncoderParameter quality = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 100L);
                                    ImageCodecInfo jpegCodec = GetEncoderInfo("image/jpeg");
                                    EncoderParameters encoderParameters = new EncoderParameters(1);
                                    encoderParameters.Param[0] = quality;
                                    try
                                    {
                                        preview.Save(pictureTargetFilePath, jpegCodec, encoderParameters);
                                        saved = true;
                                    }
                                    catch (Exception ex)
                                    {
                                        Log("Error", ex);
                                    }
                                }
                                else
                                {
                                    // A type without a preview bitmap still gets a picture,
                                    // through the same selection and view export used for rooms.
                                    saved = ShowRoomAndSavePicture(app, revelm, pictureTargetFilePath, size);
                                }
                            }
                        }
                    }
                }
            }
            return saved;
        }

        /// <summary>
        /// Linear scan of the installed GDI+ encoders; returns the first whose MIME type matches
        /// exactly (case-sensitive), or null when none does.
        /// </summary>
        private static ImageCodecInfo GetEncoderInfo(string mimeType)
        {
            ImageCodecInfo[] encoders = ImageCodecInfo.GetImageEncoders();
            foreach (ImageCodecInfo encoder in encoders)
            {
                if (encoder.MimeType == mimeType)
                {
                    return encoder;
                }
            }
            return null;
        }

        /// <summary>
        /// Caches the host application's version number, product and build in static fields.
        /// </summary>
        public static void SetRevitVersion(UIApplication app)
        {
            revitVersion = app.Application.VersionNumber;
            revitFlavour = app.Application.Product.ToString();
            revitBuild = app.Application.VersionBuild;
        }

        /// <summary>
        /// Maps a numeric DisplayUnitType value to its enum name by scanning all values; an id that
        /// matches none yields the literal text "NULL", not a null reference.
        /// </summary>
        public static string GetNameOfDisplayUnitTypeByID(int dutID)
        {
            foreach (DisplayUnitType unitType in Enum.GetValues(typeof(DisplayUnitType)))
            {
                if ((int)unitType == dutID)
                {
                    return unitType.ToString();
                }
            }
            return "NULL";
        }

        /// <summary>
        /// Same scan as for display units, over BuiltInParameter; an unknown id yields "NULL".
        /// </summary>
        public static string GetNameOfBuiltInParameterByID(int bipID)
        {
            foreach (Autodesk.Revit.DB.BuiltInParameter parameter in Enum.GetValues(typeof(Autodesk.Revit.DB.BuiltInParameter)))
            {
                if ((int)parameter == bipID)
                {
                    return parameter.ToString();
                }
            }
            return "NULL";
        }

        public static string GetIDStringByBuiltInParameter(Autodesk.Revit.DB.BuiltInParameter bip)
        {
            return GetIDByBuiltInParameter(bip).ToString();
        }

        /// <summary>
        /// The BuiltInParameter enum value cast to int is the id; built-in parameter ids are
        /// negative numbers.
        /// </summary>
        public static int GetIDByBuiltInParameter(Autodesk.Revit.DB.BuiltInParameter bip)
        {
            return (int)bip;
        }

        /// <summary>
        /// Finds a BuiltInParameter by its exact, case-sensitive enum name. An unknown name returns
        /// ALL_MODEL_MARK, so a caller cannot tell a bad name apart from a real request for that
        /// parameter.
        /// </summary>
        public static Autodesk.Revit.DB.BuiltInParameter GetBuiltInParameterByName(string parameterName)
        {
            foreach (Autodesk.Revit.DB.BuiltInParameter parameter in Enum.GetValues(typeof(Autodesk.Revit.DB.BuiltInParameter)))
            {
                if (parameter.ToString() == parameterName)
                {
                    return parameter;
                }
            }
            return Autodesk.Revit.DB.BuiltInParameter.ALL_MODEL_MARK;
        }

        /// <summary>
        /// Finds a BuiltInCategory by its exact enum name; an unknown name returns
        /// BuiltInCategory.INVALID.
        /// </summary>
        public static Autodesk.Revit.DB.BuiltInCategory GetBuiltInCategoryByName(string categoryName)
        {
            foreach (Autodesk.Revit.DB.BuiltInCategory category in Enum.GetValues(typeof(Autodesk.Revit.DB.BuiltInCategory)))
            {
                if (category.ToString() == categoryName)
                {
                    return category;
                }
            }
            return Autodesk.Revit.DB.BuiltInCategory.INVALID;
        }

        /// <summary>
        /// Serializes the whole object tree in one pass; any exception is logged and an empty
        /// string is returned.
        /// </summary>
        public static string GetXmlStringFromRevitObjects_old(RevitObjects.RevitObjects revitObjects)
        {
            string xml = "";
            try
            {
                XmlSerializer serializer = new XmlSerializer(typeof(RevitObjects.RevitObjects));
                MemoryStream stream = new MemoryStream();
                // Encoding.UTF8 makes the writer emit a byte order mark before the XML
                // declaration.
                XmlTextWriter writer = new XmlTextWriter(stream, Encoding.UTF8);
                serializer.Serialize(writer, revitObjects);
                stream = (MemoryStream)writer.BaseStream;
                UTF8Encoding encoding = new UTF8Encoding();
                xml = encoding.GetString(stream.ToArray());
                // Decoding keeps the byte order mark as a leading U+FEFF character, and
                // Substring(1) removes it, so the string starts at "<?xml".
                xml = xml.Substring(1);
            }
            catch (Exception ex)
            {
                Log("Error", ex);
            }
            return xml;
        }

        /// <summary>
        /// Serializes a reply in one of two ways, chosen by the CountDescendants result. Fewer than
        /// 10 descendants: one XmlSerializer pass over the whole tree, with no try/catch, so
        /// exceptions reach the caller. Otherwise the root element and, for a single object, its
        /// start tag and fields are written as literal text, and only nested objects go through the
        /// serializer. Failures on that second path are logged, and the result is an empty string
        /// rather than partial XML.
        /// </summary>
        public static string GetXmlStringFromRevitObjects(RevitObjects.RevitObjects revitObjects)
        {
            string xml = "";
            if (revitObjects.CountDescendants() < 10)
            {
                XmlSerializer serializer = new XmlSerializer(typeof(RevitObjects.RevitObjects));
                MemoryStream stream = new MemoryStream();
                XmlTextWriter writer = new XmlTextWriter(stream, Encoding.UTF8);
                serializer.Serialize(writer, revitObjects);
                stream = (MemoryStream)writer.BaseStream;
                UTF8Encoding encoding = new UTF8Encoding();
                xml = encoding.GetString(stream.ToArray());
                xml = xml.Substring(1);
            }
            else
            {
                try
                {
                    StringBuilder builder = new StringBuilder();
                    // Root start tag written by hand: the two namespace declarations appear once
                    // here, ElapsedTimeInMilliseconds is always "0" and IsCompleted always "true".
                    // Every variable value goes through EscapeAttribute. These element and
                    // attribute names have to match the serializer's mapping of the RevitObjects
                    // classes for both paths to give the same shape.
                    string header = "<?xml version=\"1.0\" encoding=\"utf-8\"?><RevitObjects xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" RevitOutputType=\"REVIT_OUTPUT\" ErrorMessage=\""
                        + EscapeAttribute(revitObjects.errorMessage) + "\" ErrorCode=\"" + EscapeAttribute(revitObjects.errorCode)
                        + "\" ElapsedTimeInMilliseconds=\"0\" RevitVersion=\"" + EscapeAttribute(revitObjects.revitVersion)
                        + "\" RevitFlavour=\"" + EscapeAttribute(revitObjects.revitFlavour)
                        + "\" RevitBuild=\"" + EscapeAttribute(revitObjects.revitBuild)
                        + "\" PluginVersion=\"" + EscapeAttribute(revitObjects.pluginVersion)
                        + "\" PluginPath=\"" + EscapeAttribute(revitObjects.pluginPath)
                        + "\" IsCompleted=\"true\" FilePath=\"" + EscapeAttribute(revitObjects.filePath) + "\">";
                    builder.Append(header);

                    // A null or empty object list leaves only the header, so the reply becomes
                    // "<RevitObjects ...></RevitObjects>".
                    if (revitObjects.GInfoTypenList != null && revitObjects.GInfoTypenList.Length != 0)
                    {
                        if (revitObjects.GInfoTypenList.Length > 1)
                        {
                            // Two or more objects: each is serialized on its own, and the
                            // fragments are appended one after another inside the root element.
                            XmlSerializer objectSerializer = new XmlSerializer(typeof(RevitObjects.GInfoCADObject));
                            for (int index = 0; index < revitObjects.GInfoTypenList.Length; index++)
                            {
                                MemoryStream objectStream = new MemoryStream();
                                XmlTextWriter objectWriter = new XmlTextWriter(objectStream, Encoding.UTF8);
                                objectSerializer.Serialize(objectWriter, revitObjects.GInfoTypenList[index]);
                                objectStream = (MemoryStream)objectWriter.BaseStream;
                                UTF8Encoding encoding = new UTF8Encoding();
                                // Each fragment loses its byte order mark (Substring(1)), its
                                // xsi/xsd declarations in either attribute order, and its XML
                                // declaration, so that the concatenated fragments nest cleanly
                                // under the single root.
                                builder.Append(encoding.GetString(objectStream.ToArray()).Substring(1)
                                    .Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" ", "")
                                    .Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" ", "")
                                    .Replace("<?xml version=\"1.0\" encoding=\"utf-8\"?>", ""));
                            }
                        }
                        else
                        {
                            // Exactly one object: its start tag and fields are written as literal
                            // text, and only its children go through the serializer.
                            var cadObject = revitObjects.GInfoTypenList[0];
                            string objectStart = "<GInfoCADObject CAD_OBJECT=\"" + EscapeAttribute(cadObject.cadObject)
                                + "\" TYPENGRUPPE=\"" + EscapeAttribute(cadObject.typenGruppe)
                                + "\" TYPENGRUPPE_EN=\"" + EscapeAttribute(cadObject.typenGruppe_en)
                                + "\" CAD_HANDLE=\"" + EscapeAttribute(cadObject.cadHandle)
                                + "\" CAD_GUID=\"" + EscapeAttribute(cadObject.cadGUID)
                                + "\" ObjectName=\"" + EscapeAttribute(cadObject.objectName) + "\">";
                            builder.Append(objectStart);

                            if (cadObject.parameters != null && cadObject.parameters.Length != 0)
                            {
                                for (int index = 0; index < cadObject.parameters.Length; index++)
                                {
                                    var field = cadObject.parameters[index];
                                    // One self-closing GInfoFeld element per parameter. readOnly
                                    // is written with ToString() and not escaped, unlike the other
                                    // values.
                                    string fieldXml = "<GInfoFeld CAD_PROPERTY=\"" + EscapeAttribute(field.cadProperty)
                                        + "\" FELD=\"" + EscapeAttribute(field.feld)
                                        + "\" FELDART=\"" + EscapeAttribute(field.feldart)
                                        + "\" LAENGE=\"" + EscapeAttribute(field.laenge)
                                        + "\" READONLY=\"" + field.readOnly.ToString()
                                        + "\" VALUE=\"" + EscapeAttribute(field.value) + "\" />";
                                    builder.Append(fieldXml);
                                }
                            }
                            if (cadObject.children != null && cadObject.children.Length != 0)
                            {
                                // Children are serialized one by one, like the multi-object case,
                                // but only the xsi-then-xsd order of namespace declarations is
                                // removed from them.
                                XmlSerializer childSerializer = new XmlSerializer(typeof(RevitObjects.GInfoCADObject));
                                for (int index = 0; index < cadObject.children.Length; index++)
                                {
                                    MemoryStream childStream = new MemoryStream();
                                    XmlTextWriter childWriter = new XmlTextWriter(childStream, Encoding.UTF8);
                                    childSerializer.Serialize(childWriter, cadObject.children[index]);
                                    childStream = (MemoryStream)childWriter.BaseStream;
                                    UTF8Encoding encoding = new UTF8Encoding();
                                    builder.Append(encoding.GetString(childStream.ToArray()).Substring(1)
                                        .Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" ", "")
                                        .Replace("<?xml version=\"1.0\" encoding=\"utf-8\"?>", ""));
                                }
                            }
                            builder.Append("</GInfoCADObject>");
                        }
                    }
                    builder.Append("</RevitObjects>");
                    xml = builder.ToString();
                }
                catch (Exception ex)
                {
                    Log("Error", ex);
                }
            }
            return xml;
        }

        /// <summary>
        /// One-pass serialization of a GInfoCADObjects tree; the byte order mark is stripped as in
        /// the other overloads, and errors are logged and give an empty string.
        /// </summary>
        public static string GetXmlStringFromRevitObjects(RevitObjects.GInfoCADObjects revitObjects)
        {
            string xml = "";
            try
            {
                XmlSerializer serializer = new XmlSerializer(typeof(RevitObjects.GInfoCADObjects));
                MemoryStream stream = new MemoryStream();
                XmlTextWriter writer = new XmlTextWriter(stream, Encoding.UTF8);
                serializer.Serialize(writer, revitObjects);
                stream = (MemoryStream)writer.BaseStream;
                UTF8Encoding encoding = new UTF8Encoding();
                xml = encoding.GetString(stream.ToArray());
                xml = xml.Substring(1);
            }
            catch (Exception ex)
            {
                Log("Error", ex);
            }
            return xml;
        }

        /// <summary>
        /// Returns the first View3D whose name is exactly "{3D}". If none exists, an error is
        /// logged and null is returned, so callers must check for null.
        /// </summary>
        public static Autodesk.Revit.DB.View3D Get3DView(UIApplication app, Document doc)
        {
            FilteredElementCollector collector = new FilteredElementCollector(doc);
            ICollection<Element> views = collector.OfClass(typeof(Autodesk.Revit.DB.View3D)).ToElements();
            foreach (Element element in views)
            {
                Autodesk.Revit.DB.View3D view3D = element as Autodesk.Revit.DB.View3D;
                if (view3D != null && view3D.Name != null && view3D.Name == "{3D}")
                {
                    return view3D;
                }
            }
            Log("Error", new Exception("Error when getting View3D: no {3D} view defined"));
            return null;
        }

        /// <summary>
        /// Copies the current on-screen pixels of a window into a new GDI+ image via GetDC,
        /// CreateCompatibleDC/Bitmap, SelectObject and BitBlt. rectangle receives the window's
        /// screen position and size once GetWindowRect has succeeded. Any failing call throws a
        /// Win32Exception, which is logged, and null is returned.
        /// </summary>
        public static System.Drawing.Image FromWindowHandle(IntPtr WindowHandle, out System.Drawing.Rectangle rectangle)
        {
            IntPtr windowDC = IntPtr.Zero;
            IntPtr bitmapHandle = IntPtr.Zero;
            IntPtr memoryDC = IntPtr.Zero;
            rectangle = default(System.Drawing.Rectangle);
            try
            {
                windowDC = GetDC(WindowHandle);
                if (windowDC == IntPtr.Zero)
                {
                    throw new System.ComponentModel.Win32Exception();
                }
                memoryDC = CreateCompatibleDC(windowDC);
                if (memoryDC == IntPtr.Zero)
                {
                    throw new System.ComponentModel.Win32Exception();
                }
                RECT windowRect;
                if (!GetWindowRect(WindowHandle, out windowRect))
                {
                    throw new System.ComponentModel.Win32Exception();
                }
                // Size comes from the window rectangle in screen coordinates; for example Left
                // 100, Right 900, Top 50, Bottom 650 gives an 800 by 600 bitmap.
                int width = windowRect.Right - windowRect.Left;
                int height = windowRect.Bottom - windowRect.Top;
                rectangle = new System.Drawing.Rectangle(windowRect.Left, windowRect.Top, width, height);
                bitmapHandle = CreateCompatibleBitmap(windowDC, width, height);
                if (bitmapHandle == IntPtr.Zero)
                {
                    throw new System.ComponentModel.Win32Exception();
                }
                // The previous object is kept so it can be selected back into the memory DC before
                // that DC is deleted.
                IntPtr previousObject = SelectObject(memoryDC, bitmapHandle);
                if (previousObject == IntPtr.Zero)
                {
                    throw new System.ComponentModel.Win32Exception();
                }
                if (!BitBlt(memoryDC, 0, 0, width, height, windowDC, 0, 0, SRCCOPY))
                {
                    throw new System.ComponentModel.Win32Exception();
                }
                // Each handle is set to IntPtr.Zero right after its release, so the finally block
                // only frees handles that an exception left open and never releases one twice.
                SelectObject(memoryDC, previousObject);
                DeleteDC(memoryDC);
                memoryDC = IntPtr.Zero;
                ReleaseDC(WindowHandle, windowDC);
                windowDC = IntPtr.Zero;
                // FromHbitmap makes a GDI+ copy of the bitmap, so the GDI bitmap can be deleted
                // straight afterwards while the returned image stays usable.
                System.Drawing.Image image = System.Drawing.Image.FromHbitmap(bitmapHandle);
                DeleteObject(bitmapHandle);
                bitmapHandle = IntPtr.Zero;
                GC.Collect();
                return image;
            }
            catch (Exception ex)
            {
                Log("Error", ex);
                return null;
            }
            finally
            {
                if (memoryDC != IntPtr.Zero)
                {
                    DeleteDC(memoryDC);
                }
                if (windowDC != IntPtr.Zero)
                {
                    ReleaseDC(WindowHandle, windowDC);
                }
                if (bitmapHandle != IntPtr.Zero)
                {
                    DeleteObject(bitmapHandle);
                }
                GC.Collect();
            }
        }

        /// <summary>
        /// For every view window whose title names the given file and view, captures the window
        /// with the current selection, clears the selection, captures it again, and shows both
        /// images in a modal overlay dialog. The selection stays cleared afterwards.
        /// </summary>
        public static void GetImageFromView(UIApplication app, ElementSet elements, string revitFileName, string viewName)
        {
            // Fixed pixel adjustments that turn the window rectangle into the dialog bounds: the
            // position shifts by 4 right and 30 down, and the width and height shrink by 20 each.
            int offsetLeft = 4;
            int offsetTop = 30;
            int widthReduction = 20;
            int heightReduction = 20;
            IntPtr mainWindow = GetMainWindowHandle(m_revit);
            List<IntPtr> mainChildren = GetDirectChildWindows(mainWindow);
            foreach (IntPtr childWindow in mainChildren)
            {
                StringBuilder className = new StringBuilder(100);
                GetClass(childWindow, className, 100);
                // View windows are looked for only among the direct children of a window whose
                // class name contains "MDIClient".
                if (className.ToString().Contains("MDIClient"))
                {
                    List<IntPtr> viewWindows = GetDirectChildWindows(childWindow);
                    foreach (IntPtr viewWindow in viewWindows)
                    {
                        string windowTitle = GetText(viewWindow);
                        // The file name is the text after the last " - " in the title. For
                        // example, "Plan: Level 1 - model.rvt" gives "model.rvt", and it matches
                        // viewName "Level 1" because the title contains ": Level 1 ".
                        int separatorIndex = windowTitle.LastIndexOf(" - ");
                        if (separatorIndex > -1)
                        {
                            string fileName = windowTitle.Substring(separatorIndex + 3);
                            if (fileName == revitFileName && windowTitle.Contains(": " + viewName + " "))
                            {
                                System.Drawing.Rectangle windowRectangle = default(System.Drawing.Rectangle);
                                System.Drawing.Image imageWithSelection = FromWindowHandle(viewWindow, out windowRectangle);
                                app.ActiveUIDocument.Selection.SetElementIds(new List<ElementId>());
                                // After the selection is cleared, the view is refreshed and given
                                // 200 ms to repaint before the second capture, so that capture
                                // shows the view without selection highlighting.
                                app.ActiveUIDocument.RefreshActiveView();
                                Thread.Sleep(200);
                                System.Drawing.Image imageWithoutSelection = FromWindowHandle(viewWindow, out windowRectangle);
                                windowRectangle.Height -= heightReduction;
                                windowRectangle.Width -= widthReduction;
                                System.Drawing.Rectangle overlayBounds = new System.Drawing.Rectangle(windowRectangle.Left + offsetLeft, windowRectangle.Top + offsetTop, windowRectangle.Width, windowRectangle.Height);
                                // The dialog is shown only when both captures worked; several
                                // matching windows each get their own dialog, one after another.
                                if (imageWithSelection != null && imageWithoutSelection != null)
                                {
                                    ImageOverlayDlg overlayDialog = new ImageOverlayDlg(overlayBounds, imageWithSelection, imageWithoutSelection, widthReduction, heightReduction, 500, 6);
                                    overlayDialog.ShowDialog();
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Flattens every boundary loop of the area, outer and inner, into one CurveArray, measured
        /// at the finish face. Each segment is turned into a curve by GetBoundCurve. A null
        /// boundary list gives an empty array.
        /// </summary>
        private static CurveArray GetCurvesFromArea(UIApplication app, Area area)
        {
            CurveArray curves = new CurveArray();
            SpatialElementBoundaryOptions options = new SpatialElementBoundaryOptions();
            options.SpatialElementBoundaryLocation = SpatialElementBoundaryLocation.Finish;
            options.StoreFreeBoundaryFaces = true;
            IList<IList<BoundarySegment>> boundaries = area.GetBoundarySegments(options);
            if (boundaries != null)
            {
                foreach (IList<BoundarySegment> boundary in boundaries)
                {
                    foreach (BoundarySegment segment in boundary)
                    {
                        Curve curve = GetBoundCurve(segment);
                        curves.Append(curve);
                    }
                }
            }
            return curves;
        }

        /// <summary>
        /// Checks each coordinate separately against a tolerance just over 0.001, so points are
        /// compared axis by axis (a box), not by distance.
        /// </summary>
        public static bool isAlmostEqualIn3D(XYZ p1, XYZ p2)
        {
            double tolerance = 0.0010000000474974513;
            return isAlmostEqual(p1.X, p2.X, tolerance) && isAlmostEqual(p1.Y, p2.Y, tolerance) && isAlmostEqual(p1.Z, p2.Z, tolerance);
        }

        public static bool isAlmostEqualIn3D(XYZ p1, XYZ p2, double toleranceInFeet)
        {
            return isAlmostEqual(p1.X, p2.X, toleranceInFeet) && isAlmostEqual(p1.Y, p2.Y, toleranceInFeet) && isAlmostEqual(p1.Z, p2.Z, toleranceInFeet);
        }

        /// <summary>
        /// Default tolerance of 0.001 for the three-argument overload below.
        /// </summary>
        public static bool isAlmostEqual(double d1, double d2)
        {
            double tolerance = 0.001;
            return isAlmostEqual(d1, d2, tolerance);
        }

        /// <summary>
        /// True when d2 lies in the half-open range [d1 - tolerance, d1 + tolerance). For example,
        /// d1 = 1.0 and tolerance 0.001 accept 1.0009 but reject 1.0011. The check is not symmetric
        /// at the exact upper bound.
        /// </summary>
        public static bool isAlmostEqual(double d1, double d2, double toleranceInFeet)
        {
            double tolerance = toleranceInFeet;
            if (d1 + tolerance > d2 && d1 - tolerance <= d2)
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// A point counts as inside only if the area has a location point at the same height,
        /// within 0.001, and the boundary ray test finds it inside. An area with no location, a
        /// non-point location or no boundary curves gives false.
        /// </summary>
        public static bool IsInside(UIApplication app, XYZ point, Area area)
        {
            if (area.Location == null)
            {
                return false;
            }
            LocationPoint locationPoint = area.Location as LocationPoint;
            if (locationPoint != null)
            {
                if (locationPoint.Point != null && isAlmostEqual(locationPoint.Point.Z, point.Z))
                {
                    CurveArray curves = GetCurvesFromArea(app, area);
                    return curves.Size > 0 && IsInsideEx(app, point, ref curves);
                }
            }
            return false;
        }

        /// <summary>
        /// Gathers the points where a line meets each curve. Only results reported as Overlap are
        /// read, so the results array is never touched for other outcomes, and entries without an
        /// XYZPoint are skipped.
        /// </summary>
        public static List<XYZ> GetIntersectionResults(CurveArray curves, Curve line)
        {
            List<XYZ> points = new List<XYZ>();
            foreach (Curve curve in curves)
            {
                IntersectionResultArray results;
                SetComparisonResult comparison = line.Intersect(curve, out results);
                if (comparison == SetComparisonResult.Overlap && !results.IsEmpty)
                {
                    foreach (IntersectionResult result in results)
                    {
                        if (result.XYZPoint != null)
                        {
                            points.Add(result.XYZPoint);
                        }
                    }
                }
            }
            return points;
        }

        /// <summary>
        /// Ray-parity test for whether a point lies inside a boundary: eight rays of length 5000
        /// start at the point, within a plane built from the curves. If any one ray crosses the
        /// curves an odd number of times, the point counts as inside. A ray with no crossings never
        /// makes it inside. Exceptions are logged and give false.
        /// </summary>
        public static bool IsInsideEx(UIApplication app, XYZ point, ref CurveArray curves)
        {
            try
            {
                Plane plane = ExtensionMethods.NewPlane(app.Application.Create, curves);
                double rayLength = 5000d;
                XYZ origin = app.Application.Create.NewXYZ(point);
                // 0.7853981633974483 is pi/4, a 45-degree turn used for the diagonal rays;
                // tiltAngle is a 0.001-radian turn applied to all rays.
                double diagonalAngle = 0.7853981633974483;
                double tiltAngle = 0.001;
                Transform diagonalRotation = GetRotation(origin, plane.Normal, diagonalAngle);
                Transform tiltRotation = GetRotation(origin, plane.Normal, tiltAngle);

                Autodesk.Revit.DB.Line rayUp = CreateLine(app, origin, origin.Add(plane.YVec.Multiply(rayLength)));
                Autodesk.Revit.DB.Line rayDown = CreateLine(app, origin, origin.Add(plane.YVec.Multiply(-rayLength)));
                Autodesk.Revit.DB.Line rayRight = CreateLine(app, origin, origin.Add(plane.XVec.Multiply(rayLength)));
                Autodesk.Revit.DB.Line rayLeft = CreateLine(app, origin, origin.Add(plane.XVec.Multiply(-rayLength)));

                // The four axis rays are turned slightly so that none runs exactly along a plane
                // axis. This makes a ray less likely to pass exactly through a boundary vertex,
                // where one crossing could be counted twice.
                Autodesk.Revit.DB.Line tiltedUp = GetTransformed(rayUp, tiltRotation) as Autodesk.Revit.DB.Line;
                Autodesk.Revit.DB.Line tiltedDown = GetTransformed(rayDown, tiltRotation) as Autodesk.Revit.DB.Line;
                Autodesk.Revit.DB.Line tiltedRight = GetTransformed(rayRight, tiltRotation) as Autodesk.Revit.DB.Line;
                Autodesk.Revit.DB.Line tiltedLeft = GetTransformed(rayLeft, tiltRotation) as Autodesk.Revit.DB.Line;

                // The diagonal rays are built from the already tilted rays, so they sit at 45
                // degrees plus the small tilt.
                Autodesk.Revit.DB.Line diagonalUp = GetTransformed(tiltedUp, diagonalRotation) as Autodesk.Revit.DB.Line;
                Autodesk.Revit.DB.Line diagonalDown = GetTransformed(tiltedDown, diagonalRotation) as Autodesk.Revit.DB.Line;
                Autodesk.Revit.DB.Line diagonalRight = GetTransformed(tiltedRight, diagonalRotation) as Autodesk.Revit.DB.Line;
                Autodesk.Revit.DB.Line diagonalLeft = GetTransformed(tiltedLeft, diagonalRotation) as Autodesk.Revit.DB.Line;

                List<XYZ> hitsUp = GetIntersectionResults(curves, tiltedUp);
                List<XYZ> hitsDown = GetIntersectionResults(curves, tiltedDown);
                List<XYZ> hitsRight = GetIntersectionResults(curves, tiltedRight);
                List<XYZ> hitsLeft = GetIntersectionResults(curves, tiltedLeft);
                List<XYZ> hitsDiagonalUp = GetIntersectionResults(curves, diagonalUp);
                List<XYZ> hitsDiagonalDown = GetIntersectionResults(curves, diagonalDown);
                List<XYZ> hitsDiagonalRight = GetIntersectionResults(curves, diagonalRight);
                List<XYZ> hitsDiagonalLeft = GetIntersectionResults(curves, diagonalLeft);

                // Example: one crossing on any single ray is odd and returns true, even if the
                // other rays report two crossings each.
                if ((hitsUp.Count > 0 && hitsUp.Count % 2 != 0)
                    || (hitsDiagonalUp.Count > 0 && hitsDiagonalUp.Count % 2 != 0)
                    || (hitsDown.Count > 0 && hitsDown.Count % 2 != 0)
                    || (hitsDiagonalDown.Count > 0 && hitsDiagonalDown.Count % 2 != 0)
                    || (hitsRight.Count > 0 && hitsRight.Count % 2 != 0)
                    || (hitsDiagonalRight.Count > 0 && hitsDiagonalRight.Count % 2 != 0)
                    || (hitsLeft.Count > 0 && hitsLeft.Count % 2 != 0)
                    || (hitsDiagonalLeft.Count > 0 && hitsDiagonalLeft.Count % 2 != 0))
                {
                    return true;
                }
                return false;
            }
            catch (Exception ex)
            {
                Log("Error", ex);
                return false;
            }
        }
    }

} // End of namespace RevitTCPServerPlugin
