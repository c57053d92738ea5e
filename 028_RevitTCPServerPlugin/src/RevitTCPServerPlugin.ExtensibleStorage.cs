/*
 * Stores and reads add-in data on Revit elements through Revit extensible storage. Each kind of
 * data has its own schema, identified by a GUID: an ElementId list, three single points, a
 * per-view point map, and a string map of label-family format settings. Most kinds use a
 * get-or-create helper that looks the schema up in the session and builds and registers it only if
 * it is not there. Each setter deletes the element's existing entity for that schema and then
 * writes a fresh one. Getters return an empty or default result when nothing is stored, and both
 * setters and getters log any exception instead of throwing it.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using Autodesk.Revit;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.ExtensibleStorage;
using Autodesk.Revit.DB.IFC;
using Autodesk.Revit.UI;
using RevitTCPServerPlugin;

namespace RevitTCPServerPlugin {
    public partial class RevitTCPServerPlugin : IExternalApplication {
        public List<ServerMessage> serverMessages = new List<ServerMessage> { };
        public int idcurrent_CID = -1;

        /// <summary>
        /// Builds the override schema: any application may read it, but only the add-in carrying
        /// vendorID may write it. Its one field is an array of ElementId. Finish registers the
        /// schema in the current Revit session and returns it.
        /// </summary>
        public static Schema GetNewlyCreatedOverrideSchema() {
            var schemaBuilder = new Autodesk.Revit.DB.ExtensibleStorage.SchemaBuilder(new Guid(overrideSchemaGUID));
            schemaBuilder.SetReadAccessLevel(AccessLevel.Public);
            schemaBuilder.SetWriteAccessLevel(AccessLevel.Vendor);
            schemaBuilder.SetVendorId(vendorID);
            // An array field is read and written as IList<ElementId>, which is the type
            // SetGInfoOverrides and GetGInfoOverrides pass to Entity.Set and Entity.Get.
            FieldBuilder overrideListFieldBuilder = schemaBuilder.AddArrayField(fieldNameOverrideList, typeof(ElementId));
            overrideListFieldBuilder.SetDocumentation("GInfo Override List");

            schemaBuilder.SetSchemaName(schemaNameOverride);
            schemaBuilder.SetApplicationGUID(new Guid(applicationID));

            Autodesk.Revit.DB.ExtensibleStorage.Schema schemaToRegister = schemaBuilder.Finish();

            return schemaToRegister;
        }

        /// <summary>
        /// Replaces the element's whole override list with overridenElements; nothing is merged
        /// with what was stored before, and an empty list stores an entity with an empty array.
        /// Revit refuses element changes outside an open transaction, so callers need one. Any
        /// exception, including that one, is logged and reported as false.
        /// </summary>
        public static bool SetGInfoOverrides(Element element, List<ElementId> overridenElements) {
            try {
                Schema schema = GetOverrideSchema();

                // The old entity is removed first, so the new one fully replaces it.
                element.DeleteEntity(schema);

                Entity entity = new Entity(schema);

                if (entity != null) {
                    Field overrideListField = schema.GetField(fieldNameRoleString);

                    IList<ElementId> doubleArray = overridenElements;

                    // Element ids have no unit, so an undefined display unit is passed.
                    entity.Set<IList<Autodesk.Revit.DB.ElementId>>(fieldNameOverrideList, doubleArray, DisplayUnitType.DUT_UNDEFINED);

                    element.SetEntity(entity);

                    return true;
                }

                return false;
            } catch (Exception ex) {
                Log("Error", ex);
                return false;
            }
        }

        /// <summary>
        /// Returns a new list on every path: it is empty when the element has no valid entity or
        /// when reading throws. Null ids and ids equal to InvalidElementId are dropped, so a stored
        /// list [311, -1, 402] comes back as [311, 402].
        /// </summary>
        public static List<ElementId> GetGInfoOverrides(Element element) {
            List<ElementId> overridenElements = new List<ElementId>();

            try {
                Schema schema = GetOverrideSchema();

                Entity entity = element.GetEntity(schema);
                if (entity != null && entity.IsValid()) {
                    foreach(ElementId tempElementId in entity.Get<IList<ElementId>>(schema.GetField(fieldNameOverrideList), DisplayUnitType.DUT_UNDEFINED)) {
                        if (tempElementId != null && tempElementId.IntegerValue != ElementId.InvalidElementId.IntegerValue) {
                            overridenElements.Add(tempElementId);
                        }
                    }
                }
            } catch (Exception ex) {
                Log("Error", ex);
            }

            return overridenElements;
        }

        /// <summary>
        /// Get-or-create: Lookup returns null when this GUID is not registered in the session, and
        /// only then is the schema built. The stamp legend, stamp point, per-view and label-family
        /// schema getters below work the same way.
        /// </summary>
        public static Schema GetLegendPointSchema() {
            Schema schema = GetCurrentLegendPointSchema();

            if (schema == null) {
                schema = GetNewlyCreatedLegendPointSchema();
            }

            return schema;
        }

        public static Schema GetCurrentLegendPointSchema() {
            Schema schema = Autodesk.Revit.DB.ExtensibleStorage.Schema.Lookup(new Guid(legendPointSchemaGUID));

            return schema;
        }

        /// <summary>
        /// Builds the legend-point schema, which holds a single XYZ field and has the same access
        /// levels, vendor and application GUID as the override schema.
        /// </summary>
        public static Schema GetNewlyCreatedLegendPointSchema() {
            var schemaBuilder = new Autodesk.Revit.DB.ExtensibleStorage.SchemaBuilder(new Guid(legendPointSchemaGUID));
            schemaBuilder.SetReadAccessLevel(AccessLevel.Public);
            schemaBuilder.SetWriteAccessLevel(AccessLevel.Vendor);
            schemaBuilder.SetVendorId(vendorID);
            FieldBuilder legendPointFieldBuilder = schemaBuilder.AddSimpleField(fieldNameLegendPoint, typeof(XYZ));
            // Revit requires a unit type on XYZ fields. With length as the unit, Set and Get can
            // take a DisplayUnitType and convert between it and internal units.
            legendPointFieldBuilder.SetUnitType(UnitType.UT_Length);
            legendPointFieldBuilder.SetDocumentation("GInfo LegendPoint");

            schemaBuilder.SetSchemaName(schemaNameLegendPoint);
            schemaBuilder.SetApplicationGUID(new Guid(applicationID));

            Autodesk.Revit.DB.ExtensibleStorage.Schema schemaToRegister = schemaBuilder.Finish();

            return schemaToRegister;
        }

        /// <summary>
        /// Stores one point per element and replaces any earlier one. A null point only deletes the
        /// stored point and returns false, so passing null is how the point is cleared.
        /// </summary>
        public static bool SetGInfoLegendPoint(Element element, XYZ point) {
            try {
                Schema schema = GetLegendPointSchema();

                element.DeleteEntity(schema);

                if(point != null) {
                    Entity entity = new Entity(schema);

                    if (entity != null) {
                        // The point is taken as meters and stored in Revit internal length units
                        // (feet). For example, X = 1.0 is stored as about 3.2808.
                        entity.Set<XYZ>(schema.GetField(fieldNameLegendPoint), point, DisplayUnitType.DUT_METERS);

                        element.SetEntity(entity);

                        return true;
                    }
                }

                return false;
            } catch (Exception ex) {
                Log("Error", ex);
                return false;
            }
        }

        /// <summary>
        /// Returns the point converted back to meters, so it matches what SetGInfoLegendPoint was
        /// given. A null element, a missing entity or an exception all give null.
        /// </summary>
        public static XYZ GetGInfoLegendPoint(Element element) {
            try {
                if(element != null) {
                    Schema schema = GetLegendPointSchema();

                    Entity entity = element.GetEntity(schema);
                    if (entity != null && entity.IsValid()) {
                        return entity.Get<XYZ>(schema.GetField(fieldNameLegendPoint), DisplayUnitType.DUT_METERS);
                    }
                }

                return null;
            } catch (Exception ex) {
                Log("Error", ex);
                return null;
            }
        }

        /// <summary>
        /// Get-or-create for the stamp legend point, keyed by its own GUID so it is stored
        /// separately from the plain legend point.
        /// </summary>
        public static Schema GetStampLegendPointSchema() {
            Schema schema = GetCurrentStampLegendPointSchema();

            if (schema == null) {
                schema = GetNewlyCreatedStampLegendPointSchema();
            }

            return schema;
        }

        public static Schema GetCurrentStampLegendPointSchema() {
            Schema schema = Autodesk.Revit.DB.ExtensibleStorage.Schema.Lookup(new Guid(stampLegendPointSchemaGUID));

            return schema;
        }

        /// <summary>
        /// Same layout as the legend-point schema: one XYZ length field, with its own field name,
        /// schema name and GUID.
        /// </summary>
        public static Schema GetNewlyCreatedStampLegendPointSchema() {
            var schemaBuilder = new Autodesk.Revit.DB.ExtensibleStorage.SchemaBuilder(new Guid(stampLegendPointSchemaGUID));
            schemaBuilder.SetReadAccessLevel(AccessLevel.Public);
            schemaBuilder.SetWriteAccessLevel(AccessLevel.Vendor);
            schemaBuilder.SetVendorId(vendorID);
            FieldBuilder stampLegendPointFieldBuilder = schemaBuilder.AddSimpleField(fieldNameStampLegendPoint, typeof(XYZ));
            stampLegendPointFieldBuilder.SetUnitType(UnitType.UT_Length);
            stampLegendPointFieldBuilder.SetDocumentation("GInfo Stamp LegendPoint");

            schemaBuilder.SetSchemaName(schemaNameStampLegendPoint);
            schemaBuilder.SetApplicationGUID(new Guid(applicationID));

            Autodesk.Revit.DB.ExtensibleStorage.Schema schemaToRegister = schemaBuilder.Finish();

            return schemaToRegister;
        }

        /// <summary>
        /// Same contract as SetGInfoLegendPoint: the input is in meters, a null point clears the
        /// stored value and returns false, and an error is logged and returns false.
        /// </summary>
        public static bool SetGInfoStampLegendPoint(Element element, XYZ point) {
            try {
                Schema schema = GetStampLegendPointSchema();

                element.DeleteEntity(schema);

                if (point != null) {
                    Entity entity = new Entity(schema);

                    if (entity != null) {
                        entity.Set<XYZ>(schema.GetField(fieldNameStampLegendPoint), point, DisplayUnitType.DUT_METERS);

                        element.SetEntity(entity);

                        return true;
                    }
                }

                return false;
            } catch (Exception ex) {
                Log("Error", ex);
                return false;
            }
        }

        /// <summary>
        /// Reads the stamp legend point in meters, or returns null if there is no element, no
        /// entity or an error.
        /// </summary>
        public static XYZ GetGInfoStampLegendPoint(Element element) {
            try {
                if (element != null) {
                    Schema schema = GetStampLegendPointSchema();

                    Entity entity = element.GetEntity(schema);
                    if (entity != null && entity.IsValid()) {
                        return entity.Get<XYZ>(schema.GetField(fieldNameStampLegendPoint), DisplayUnitType.DUT_METERS);
                    }
                }

                return null;
            } catch (Exception ex) {
                Log("Error", ex);
                return null;
            }
        }

        /// <summary>
        /// Get-or-create for the stamp insert-point schema.
        /// </summary>
        public static Schema GetStampPointSchema() {
            Schema schema = GetCurrentStampPointSchema();

            if (schema == null) {
                schema = GetNewlyCreatedStampPointSchema();
            }

            return schema;
        }

        public static Schema GetCurrentStampPointSchema() {
            Schema schema = Autodesk.Revit.DB.ExtensibleStorage.Schema.Lookup(new Guid(stampInsertPointSchemaGUID));

            return schema;
        }

        /// <summary>
        /// One XYZ length field for a single stamp insert point per element, with the same access
        /// settings as the other schemas.
        /// </summary>
        public static Schema GetNewlyCreatedStampPointSchema() {
            var schemaBuilder = new Autodesk.Revit.DB.ExtensibleStorage.SchemaBuilder(new Guid(stampInsertPointSchemaGUID));
            schemaBuilder.SetReadAccessLevel(AccessLevel.Public);
            schemaBuilder.SetWriteAccessLevel(AccessLevel.Vendor);
            schemaBuilder.SetVendorId(vendorID);
            FieldBuilder stampInsertPointFieldBuilder = schemaBuilder.AddSimpleField(fieldNameStampInsertPoint, typeof(XYZ));
            stampInsertPointFieldBuilder.SetUnitType(UnitType.UT_Length);
            stampInsertPointFieldBuilder.SetDocumentation("GInfo Stamp InsertPoint");

            schemaBuilder.SetSchemaName(schemaNameStampInsertPoint);
            schemaBuilder.SetApplicationGUID(new Guid(applicationID));

            Autodesk.Revit.DB.ExtensibleStorage.Schema schemaToRegister = schemaBuilder.Finish();

            return schemaToRegister;
        }

        /// <summary>
        /// Replaces the element's single stamp insert point, taking meters as input. A null point
        /// removes it and returns false.
        /// </summary>
        public static bool SetGInfoStampPoint(Element element, XYZ point) {
            try {
                Schema schema = GetStampPointSchema();

                element.DeleteEntity(schema);

                if (point != null) {
                    Entity entity = new Entity(schema);

                    if (entity != null) {
                        entity.Set<XYZ>(schema.GetField(fieldNameStampInsertPoint), point, DisplayUnitType.DUT_METERS);

                        element.SetEntity(entity);

                        return true;
                    }
                }

                return false;
            } catch (Exception ex) {
                Log("Error", ex);
                return false;
            }
        }

        /// <summary>
        /// Returns the single insert point in meters. The per-view variant below is a separate
        /// schema, so the two values do not affect each other.
        /// </summary>
        public static XYZ GetGInfoStampPoint(Element element) {
            try {
                if (element != null) {
                    Schema schema = GetStampPointSchema();

                    Entity entity = element.GetEntity(schema);
                    if (entity != null && entity.IsValid()) {
                        return entity.Get<XYZ>(schema.GetField(fieldNameStampInsertPoint), DisplayUnitType.DUT_METERS);
                    }
                }

                return null;
            } catch (Exception ex) {
                Log("Error", ex);
                return null;
            }
        }

        /// <summary>
        /// Get-or-create for the schema that maps view ids to stamp insert points.
        /// </summary>
        public static Schema GetStampPointPerViewSchema() {
            Schema schema = GetCurrentStampPointPerViewSchema();

            if (schema == null) {
                schema = GetNewlyCreatedStampPointPerViewSchema();
            }

            return schema;
        }

        public static Schema GetCurrentStampPointPerViewSchema() {
            Schema schema = Autodesk.Revit.DB.ExtensibleStorage.Schema.Lookup(new Guid(stampInsertPointPerViewSchemaGUID));

            return schema;
        }

        /// <summary>
        /// The map field is keyed by the integer view id. No unit type is set here, so Set and Get
        /// below are called without a DisplayUnitType and coordinates pass through in whatever
        /// units the caller uses.
        /// </summary>
        public static Schema GetNewlyCreatedStampPointPerViewSchema() {
            var schemaBuilder = new Autodesk.Revit.DB.ExtensibleStorage.SchemaBuilder(new Guid(stampInsertPointPerViewSchemaGUID));
            schemaBuilder.SetReadAccessLevel(AccessLevel.Public);
            schemaBuilder.SetWriteAccessLevel(AccessLevel.Vendor);
            schemaBuilder.SetVendorId(vendorID);
            FieldBuilder stampInsertPointPerViewFieldBuilder = schemaBuilder.AddMapField(fieldNameStampInsertPointPerView, typeof(int), typeof(XYZ));
            stampInsertPointPerViewFieldBuilder.SetDocumentation("GInfo Stamp InsertPoint Per View");

            schemaBuilder.SetSchemaName(schemaNameStampInsertPointPerView);
            schemaBuilder.SetApplicationGUID(new Guid(applicationID));

            Autodesk.Revit.DB.ExtensibleStorage.Schema schemaToRegister = schemaBuilder.Finish();

            return schemaToRegister;
        }

        /// <summary>
        /// Adds or replaces one view's point and keeps every other view's entry. For example,
        /// stored {100: (1,2,0)} followed by a call for view 200 with (3,4,0) gives {100: (1,2,0),
        /// 200: (3,4,0)}, and a later call for view 100 overwrites only that entry. A null point
        /// deletes the entity, so every view's entry is removed, and false is returned.
        /// </summary>
        public static bool SetGInfoStampPointPerView(Element element, View view, XYZ point) {
            try {
                // Reading view.Id throws if view is null; that exception is logged and the method
                // returns false.
                int viewId = view.Id.IntegerValue;

                Schema schema = GetStampPointPerViewSchema();

                // The existing map has to be read before DeleteEntity below, because afterwards
                // the entity is gone.
                Entity existingEntity = element.GetEntity(schema);
                IDictionary<int, XYZ> existingDict = null;
                if (existingEntity != null && existingEntity.IsValid()) {
                    existingDict = existingEntity.Get<IDictionary<int, XYZ>>(schema.GetField(fieldNameStampInsertPointPerView));
                }

                element.DeleteEntity(schema);

                if (point != null) {
                    Entity entity = new Entity(schema);

                    if (entity != null) {
                        IDictionary<int, XYZ> pointPerViewDict = existingDict;

                        if(pointPerViewDict == null) {
                            pointPerViewDict = new Dictionary<int, XYZ>();
                        }

                        // The entries are copied into a new Dictionary with new XYZ instances, so
                        // the value written is built only from this method's own objects.
                        IDictionary<int, XYZ> tempDict = new Dictionary<int, XYZ>();

                        foreach (var keyValue in pointPerViewDict) {
                            if(point != null) {
                                tempDict.Add(keyValue.Key, new XYZ(keyValue.Value.X, keyValue.Value.Y, keyValue.Value.Z));
                            }
                        }

                        // The indexer adds the key if it is new and overwrites it otherwise, which
                        // keeps view ids unique in the map.
                        tempDict[viewId] = new XYZ(point.X, point.Y, point.Z);

                        entity.Set<IDictionary<int, XYZ>>(schema.GetField(fieldNameStampInsertPointPerView), tempDict);

                        element.SetEntity(entity);

                        return true;
                    }
                }

                return false;
            } catch (Exception ex) {
                Log("Error", ex);
                return false;
            }
        }

        /// <summary>
        /// Looks up the point saved for this view's integer id. The result is null when the element
        /// is null, nothing is stored, or this view has no entry.
        /// </summary>
        public static XYZ GetGInfoStampPointPerView(Element element, View view) {
            try {
                int viewId = view.Id.IntegerValue;

                if (element != null) {
                    Schema schema = GetStampPointPerViewSchema();

                    Entity entity = element.GetEntity(schema);
                    if (entity != null && entity.IsValid()) {
                        IDictionary<int, XYZ> pointPerViewDict = entity.Get<IDictionary<int, XYZ>>(schema.GetField(fieldNameStampInsertPointPerView));

                        if(pointPerViewDict != null) {
                            if(pointPerViewDict.ContainsKey(viewId)) {
                                return pointPerViewDict[viewId];
                            }
                        }
                    }
                }

                return null;
            } catch (Exception ex) {
                Log("Error", ex);
                return null;
            }
        }

        /// <summary>
        /// Get-or-create for the label-family properties schema.
        /// </summary>
        public static Schema GetPropertiesForLabelFamiliesSchema() {
            Schema schema = GetCurrentPropertiesForLabelFamiliesSchema();

            if (schema == null) {
                schema = GetNewlyCreatedPropertiesForLabelFamiliesSchema();
            }

            return schema;
        }

        public static Schema GetCurrentPropertiesForLabelFamiliesSchema() {
            Schema schema = Autodesk.Revit.DB.ExtensibleStorage.Schema.Lookup(new Guid(propertiesForLabelFamiliesSchemaGUID));

            return schema;
        }

        /// <summary>
        /// A string-to-string map field, so settings of any type are stored as text and parsed
        /// again on read.
        /// </summary>
        public static Schema GetNewlyCreatedPropertiesForLabelFamiliesSchema() {
            var schemaBuilder = new Autodesk.Revit.DB.ExtensibleStorage.SchemaBuilder(new Guid(propertiesForLabelFamiliesSchemaGUID));
            schemaBuilder.SetReadAccessLevel(AccessLevel.Public);
            schemaBuilder.SetWriteAccessLevel(AccessLevel.Vendor);
            schemaBuilder.SetVendorId(vendorID);
            FieldBuilder stampInsertPointPerViewFieldBuilder = schemaBuilder.AddMapField(fieldNameGInfoPropertiesForLabelFamilies, typeof(string), typeof(string));
            stampInsertPointPerViewFieldBuilder.SetDocumentation("GInfo Properties for Label Families");

            schemaBuilder.SetSchemaName(schemaNameGInfoPropertiesForLabelFamilies);
            schemaBuilder.SetApplicationGUID(new Guid(applicationID));

            Schema schemaToRegister = schemaBuilder.Finish();

            return schemaToRegister;
        }

        /// <summary>
        /// Writes the layout settings and the list of text formats into one flat key/value map on
        /// the family, replacing whatever was stored before. Text format number j is stored under
        /// the keys Font j, Bold j, Italic j, Underline j, ColorAcad j and Size j.
        /// </summary>
        public static bool SetGInfoPropertiesForLabelFamilies(
            Family element,
            int innerTextAlign,
            int align,
            bool isInner,
            bool isVerticallyStacked,
            double spacingV,
            double spacingH,
            double spacingBetween,
            double scale,
            List<TextFormat> textFormats) {
            try {
                // Doubles are written with en-US formatting so that the decimal separator is
                // always a point; for example, 0.5 is stored as "0.5", not "0,5".
                // GetGInfoPropertiesForLabelFamilies parses with the same culture.
                CultureInfo culture = new CultureInfo("en-US");
                Schema schema = GetPropertiesForLabelFamiliesSchema();

                element.DeleteEntity(schema);

                Entity entity = new Entity(schema);

                if (entity != null) {

                    IDictionary<string, string> tempDict = new Dictionary<string, string>();
                    // Integers use default formatting and booleans become "True" or "False", which
                    // the reader matches case-insensitively.
                    tempDict.Add("innerTextAlign", innerTextAlign.ToString());
                    tempDict.Add("align", align.ToString());
                    tempDict.Add("isInner", isInner.ToString());
                    tempDict.Add("isVerticallyStacked", isVerticallyStacked.ToString());
                    tempDict.Add("spacingV", spacingV.ToString(culture));
                    tempDict.Add("spacingH", spacingH.ToString(culture));
                    tempDict.Add("spacingBetween", spacingBetween.ToString(culture));
                    tempDict.Add("scale", scale.ToString(culture));

                    // The suffix counts from 0 in list order. Three formats produce keys Font0 to
                    // Font2 and the matching style keys.
                    int j = 0;
                    foreach (var textFormat in textFormats) {
                        tempDict.Add("Font" + j, textFormat.fontName);
                        tempDict.Add("Bold" + j, textFormat.bold.ToString());
                        tempDict.Add("Italic" + j, textFormat.italic.ToString());
                        tempDict.Add("Underline" + j, textFormat.underline.ToString());
                        tempDict.Add("ColorAcad" + j, textFormat.colorAcad.ToString());
                        tempDict.Add("Size" + j, textFormat.size.ToString());

                        j += 1;
                    }

                    entity.Set<IDictionary<string, string>>(schema.GetField(fieldNameGInfoPropertiesForLabelFamilies), tempDict);

                    element.SetEntity(entity);

                    return true;
                }

                return false;
            } catch (Exception ex) {
                Log("Error", ex);
                return false;
            }
        }

        /// <summary>
        /// Builds a single string that identifies a family's stored label format. Two families with
        /// the same settings and text formats produce equal strings. For example, settings 1, 2,
        /// True, False, 0.5, 0, 1.25, 1 give the prefix "1_2_True_False_0.5_0_1.25_1_", and each
        /// text format's string is appended to it.
        /// </summary>
        public static string GetAvailableFormat(Family element) {
            StringBuilder formatString = new StringBuilder();

            CultureInfo culture = new CultureInfo("en-US");

            int innerTextAlign = 0;
            int align = 0;
            bool isInner = true;
            bool isVerticallyStacked = true;
            double spacingV = 0;
            double spacingH = 0;
            double spacingBetween = 0;
            double scale = 1;

            // The locals are only initial values; the call assigns all eight out parameters, using
            // defaults for any key that is missing.
            List<TextFormat> textFormats = GetGInfoPropertiesForLabelFamilies(element, out innerTextAlign, out align, out isInner, out isVerticallyStacked, out spacingV, out spacingH, out spacingBetween, out scale);

            // Without any text format the result is an empty string, even when the scalar settings
            // are stored.
            if (textFormats.Count > 0) {
                formatString.Append(innerTextAlign.ToString());
                formatString.Append("_");
                formatString.Append(align.ToString());
                formatString.Append("_");
                formatString.Append(isInner.ToString());
                formatString.Append("_");
                formatString.Append(isVerticallyStacked.ToString());
                formatString.Append("_");
                formatString.Append(spacingV.ToString(culture));
                formatString.Append("_");
                formatString.Append(spacingH.ToString(culture));
                formatString.Append("_");
                formatString.Append(spacingBetween.ToString(culture));
                formatString.Append("_");
                formatString.Append(scale.ToString(culture));
                formatString.Append("_");
                foreach (var textFormat in textFormats) {
                    formatString.Append(GetFormatString(textFormat));
                }
            }

            return formatString.ToString();
        }

        /// <summary>
        /// Joins the font name and the five style values with no separator. For a format whose
        /// values print as "Arial", 1, 0, 0, 7, 12, the result is "Arial100712".
        /// </summary>
        public static string GetFormatString(TextFormat textFormat) {
            StringBuilder formatString = new StringBuilder();
            formatString.Append(textFormat.fontName);
            formatString.Append(textFormat.bold.ToString());
            formatString.Append(textFormat.italic.ToString());
            formatString.Append(textFormat.underline.ToString());
            formatString.Append(textFormat.colorAcad.ToString());
            formatString.Append(textFormat.size.ToString());
            return formatString.ToString();
        }

        /// <summary>
        /// Reads back what SetGInfoPropertiesForLabelFamilies wrote. The defaults (0, 0, true,
        /// true, 0, 0, 0, 1) are assigned before anything else, so every out parameter has a value
        /// on every return path, including null element, missing entity and error.
        /// </summary>
        public static List<TextFormat> GetGInfoPropertiesForLabelFamilies(
            Family element,
            out int innerTextAlign,
            out int align,
            out bool isInner,
            out bool isVerticallyStacked,
            out double spacingV,
            out double spacingH,
            out double spacingBetween,
            out double scale) {
            List<TextFormat> textFormats = new List<TextFormat>();

            innerTextAlign = 0;
            align = 0;
            isInner = true;
            isVerticallyStacked = true;
            spacingV = 0;
            spacingH = 0;
            spacingBetween = 0;
            scale = 1;

            try {
                CultureInfo culture = new CultureInfo("en-US");

                if (element != null) {
                    Schema schema = GetPropertiesForLabelFamiliesSchema();

                    Entity entity = element.GetEntity(schema);
                    if (entity != null && entity.IsValid()) {
                        IDictionary<string, string> formatDict = entity.Get<IDictionary<string, string>>(schema.GetField(fieldNameGInfoPropertiesForLabelFamilies));

                        // Each scalar key is optional; a key that is missing leaves its default in
                        // place.
                        if(formatDict != null) {

                            if(formatDict.ContainsKey("innerTextAlign")) {
                                innerTextAlign = Convert.ToInt32(formatDict["innerTextAlign"]);
                            }
                            if (formatDict.ContainsKey("align")) {
                                align = Convert.ToInt32(formatDict["align"]);
                            }
                            if (formatDict.ContainsKey("isInner")) {
                                // Comparing in upper case accepts the "True" text that
                                // bool.ToString writes, and any other text reads as false.
                                isInner = formatDict["isInner"].ToUpper() == "TRUE";
                            }
                            if (formatDict.ContainsKey("isVerticallyStacked")) {
                                isVerticallyStacked = formatDict["isVerticallyStacked"].ToUpper() == "TRUE";
                            }
                            if (formatDict.ContainsKey("spacingV")) {
                                // The same en-US culture as the writer, so "0.5" parses as 0.5 on
                                // any machine.
                                spacingV = Convert.ToDouble(formatDict["spacingV"], culture);
                            }
                            if (formatDict.ContainsKey("spacingH")) {
                                spacingH = Convert.ToDouble(formatDict["spacingH"], culture);
                            }
                            if (formatDict.ContainsKey("spacingBetween")) {
                                spacingBetween = Convert.ToDouble(formatDict["spacingBetween"], culture);
                            }
                            if (formatDict.ContainsKey("scale")) {
                                scale = Convert.ToDouble(formatDict["scale"], culture);
                            }

                            // Only indices 0 to 9 are checked. Missing indices are skipped, so
                            // stored Font0 and Font2 give a list of two formats.
                            for (int j = 0; j < 10; j++) {
                                if (formatDict.ContainsKey("Font" + j)) {
                                    string fontName = formatDict["Font" + j];
                                    // Once a Font key is found, its five style keys are read
                                    // without checks. A missing key or non-numeric text throws;
                                    // the catch logs it and returns the formats collected so far,
                                    // while the scalars keep the values already parsed.
                                    int bold = Convert.ToInt32(formatDict["Bold" + j]);
                                    int italic = Convert.ToInt32(formatDict["Italic" + j]);
                                    int underline = Convert.ToInt32(formatDict["Underline" + j]);
                                    int colorAcad = Convert.ToInt32(formatDict["ColorAcad" + j]);
                                    int size = Convert.ToInt32(formatDict["Size" + j]);

                                    TextFormat textFormat = new TextFormat(fontName, bold, italic, underline, colorAcad, size);

                                    textFormats.Add(textFormat);
                                }
                            }
                        }
                    }
                }

                // The list is never null: it is empty when nothing is stored, and partly filled
                // when an error occurs in the loop.
                return textFormats;
            } catch (Exception ex) {
                Log("Error", ex);
                return textFormats;
            }
        }
    }
}
