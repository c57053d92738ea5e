using System;
using System.Collections.Generic;
using System.Linq;

using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB.Structure;


using Autodesk.Revit.DB.ExtensibleStorage;
using Autodesk.Revit.Exceptions;


namespace RevitTCPServerPlugin
{
    /// <summary>
    /// Keeps a source ID and a target tag ID on elements through extensible storage schemas found
    /// by fixed GUIDs.
    /// </summary>
    public class XDataTools
    {
        public static string vendorID = "AGCS";
        /// <summary>
        /// Changing any GUID, vendor or field name makes data already stored in models unreadable
        /// through these helpers.
        /// </summary>
        public static string applicationID = "2AB8BB8C-EDF0-4DDB-BD23-CAEDBF36B6DA";
        public static string schemaNameSourceId = "SourceSchema";
        public static string fieldNameSourceId = "SourceId";
        public static string sourceIdSchemaGUID = "B1739ED4-EB58-46E8-8033-A5F779C9D664";
        public static string curveTextSchemaGUID = "BB788ABC-F567-4125-A39B-7A131BB458B3";
        public static string schemaNameCurveTextParts = "GInfoTagObject";
        public static string fieldNameTextNoteTypeID = "GInfoTargetObjectElementID";


        /// <summary>
        /// Returns the ID(s) of an element's copies
        /// </summary>
        /// <param name="element">Element</param>
        /// <returns>ID(s) of copies( if any)</returns>
        public List<ElementId> GetCopiesOfElement(Element element, ref List<Element> elements)
        {
            int sourceIdInt = element.Id.IntegerValue;

            List<ElementId> idsList = new List<ElementId>();

            for (int i = 0; i < elements.Count; i++)
            {
                // The element itself is skipped, since an element marked by SetSourceId stores its
                // own ID.
                if (elements[i].Id.IntegerValue == sourceIdInt)
                {
                    continue;
                }

                ElementId sourceId = XDataTools.GetSourceID(elements[i]);

                // An element counts as a copy here when the source ID it carries matches the given
                // element's ID.
                if (sourceId != ElementId.InvalidElementId &&
                    sourceId.IntegerValue == sourceIdInt)
                {
                    idsList.Add(elements[i].Id);
                }
            }

            return idsList;
        }

        /// <summary>
        /// Returns the ID(s) of the elements that are copies
        /// </summary>
        /// <param name="elements">Elements to check</param>
        /// <returns>ID(s) of copies( if any)</returns>
        public List<ElementId> GetCopies(ref List<Element> elements)
        {
            List<ElementId> idsList = new List<ElementId>();

            for (int i = 0; i < elements.Count; i++)
            {
                if (XDataTools.isCopy(elements[i]) == true)
                {
                    idsList.Add(elements[i].Id);
                }
            }

            return idsList;
        }

        public static bool isCopy(Element element)
        {
            ElementId sourceId = XDataTools.GetSourceID(element);
            if (sourceId == ElementId.InvalidElementId) { return false; }

            // True only when the stored ID differs from the element's own ID; SetSourceId writes the
            // element's own ID, so a copy carries its original's ID.
            if (sourceId.IntegerValue != element.Id.IntegerValue) { return true; }
            return false;
        }

        /// <summary>
        /// This method returns the SourceId schema
        /// If that schema exists (i.e. not null), then that schema is returned
        /// IF that schema doesn't exist, the NewlyCreated version is returned.
        /// </summary>
        /// <returns></returns>
        public static Schema GetSourceIdElementSchema()
        {
            Schema retSchema = GetCurrentSourceIdElementSchema();
            if (retSchema == null)
            {
                retSchema = GetNewlyCreatedSourceIdElementSchema();
            }
            return retSchema;
        }

        /// <summary>
        /// This method checks to see if the SourceId schema
        /// exists in the Revit application memory
        /// </summary>
        /// <returns></returns>
        public static Schema GetCurrentSourceIdElementSchema()
        {
            Schema retSchema = Schema.Lookup(new Guid(sourceIdSchemaGUID));
            return retSchema;
        }

        /// <summary>
        /// This method creates an entirely new SourceId schema. It
        /// doesn't first check to see if the schema already exists, hence the name
        /// "Newly Created"
        /// </summary>
        /// <returns></returns>
        public static Schema GetNewlyCreatedSourceIdElementSchema()
        {
            SchemaBuilder sb = new SchemaBuilder(new Guid(sourceIdSchemaGUID));
            sb.SetReadAccessLevel(AccessLevel.Public);
            // Write access is limited to the vendor, so only an add-in registered with this vendor
            // ID can write the field.
            sb.SetWriteAccessLevel(AccessLevel.Vendor);
            sb.SetVendorId(XDataTools.vendorID);

            //...That store elementId integers
            FieldBuilder fb = sb.AddSimpleField(fieldNameSourceId, typeof(ElementId));
            fb.SetDocumentation("ID of the Source Object Element");

            sb.SetSchemaName(schemaNameSourceId);

            sb.SetApplicationGUID(new Guid(applicationID));

            Schema retSchema = sb.Finish();
            return retSchema;
        }


        /// <summary>
        /// Stores the element's own ID as source ID in the element
        /// </summary>
        /// <param name="child">Element</param>
        /// <returns></returns>
        public static bool SetSourceId(Element child)
        {
            try
            {
                Schema schema = GetSourceIdElementSchema();

                // Any existing entity is removed before the new one is written, so each element
                // keeps a single value. Writing needs an open transaction; a failure is logged and
                // returns false.
                child.DeleteEntity(schema);

                Entity ent = new Entity(schema);
                if (ent != null)
                {
                    Field fieldSourceId = schema.GetField(fieldNameSourceId);
                    ent.Set<ElementId>(fieldSourceId, child.Id, DisplayUnitType.DUT_UNDEFINED);
                    child.SetEntity(ent);
                    return true;
                }

                return false;
            }
            catch (Exception ex)
            {
                RevitTCPServerPlugin.Log("Error", ex);
                return false;
            }
        }


        /// <summary>
        /// Gets the source ID from an element
        /// </summary>
        /// <param name="child"></param>
        /// <returns></returns>
        public static ElementId GetSourceID(Element child)
        {
            // Returns InvalidElementId when the element carries no entity or reading fails.
            ElementId sourceId = ElementId.InvalidElementId;

            try
            {
                Schema schema = GetSourceIdElementSchema();

                Entity ent = child.GetEntity(schema);

                if (ent != null && ent.IsValid())
                {
                    sourceId = ent.Get<ElementId>(schema.GetField(fieldNameSourceId), DisplayUnitType.DUT_UNDEFINED);
                }
            }
            catch (Exception ex)
            {
                RevitTCPServerPlugin.Log("Error", ex);
            }

            return sourceId;

        }

        /// <summary>
        /// This method returns the text schema
        /// If that schema exists (i.e. not null), then that schema is returned
        /// IF that schema doesn't exist, the NewlyCreated version is returned.
        /// </summary>
        /// <returns></returns>
        public static Schema GetTextSchema()
        {
            Schema retSchema = GetCurrentTextSchema();
            if (retSchema == null)
            {
                retSchema = GetNewlyCreatedTextSchema();
            }
            return retSchema;
        }

        /// <summary>
        /// This method checks to see if the text schema
        /// exists in the Revit application memory
        /// </summary>
        /// <returns></returns>
        public static Schema GetCurrentTextSchema()
        {
            Schema retSchema = Schema.Lookup(new Guid(curveTextSchemaGUID));
            return retSchema;
        }

        /// <summary>
        /// This method creates an entirely new text schema. It
        /// doesn't first check to see if the schema already exists, hence the name
        /// "Newly Created"
        /// </summary>
        /// <returns></returns>
        public static Schema GetNewlyCreatedTextSchema()
        {
            SchemaBuilder sb = new SchemaBuilder(new Guid(curveTextSchemaGUID));
            sb.SetReadAccessLevel(AccessLevel.Public);
            // Unlike the source ID schema, anyone may write this one.
            sb.SetWriteAccessLevel(AccessLevel.Public);
            sb.SetVendorId(XDataTools.vendorID);

            //...That store elementId integers
            FieldBuilder fb = sb.AddSimpleField(fieldNameTextNoteTypeID, typeof(ElementId));
            fb.SetDocumentation("GInfo Target Object Element ID");

            sb.SetSchemaName(schemaNameCurveTextParts);

            sb.SetApplicationGUID(new Guid(applicationID));

            Schema retSchema = sb.Finish();
            return retSchema;
        }


        /// <summary>
        /// Stores the target element ID in an element
        /// </summary>
        /// <param name="element">Element</param>
        /// <param name="targetElementID">ID of target element</param>
        /// <returns></returns>
        public static bool SetGInfoTargetTagID(Element element, ElementId targetElementID)
        {
            try
            {
                Schema schema = GetTextSchema();

                element.DeleteEntity(schema);

                Entity ent = new Entity(schema);
                if (ent != null)
                {
                    Field fieldSourceId = schema.GetField(fieldNameTextNoteTypeID);
                    ent.Set<ElementId>(fieldSourceId, targetElementID, DisplayUnitType.DUT_UNDEFINED);
                    element.SetEntity(ent);
                    return true;
                }

                return false;
            }
            catch (Exception ex)
            {
                RevitTCPServerPlugin.Log("Error", ex);
                return false;
            }
        }


        /// <summary>
        /// Gets the target element ID from an element
        /// </summary>
        /// <param name="element"></param>
        /// <returns></returns>
        public static ElementId GetGInfoTargetTagID(Element element)
        {
            try
            {
                Schema schema = GetTextSchema();

                Entity ent = element.GetEntity(schema);

                // A missing or invalid entity, or any error, gives InvalidElementId, so callers
                // cannot tell "not set" apart from "failed".
                if (ent != null && ent.IsValid())
                {
                    return ent.Get<ElementId>(schema.GetField(fieldNameTextNoteTypeID), DisplayUnitType.DUT_UNDEFINED);
                }
                return ElementId.InvalidElementId;
            }
            catch (Exception ex)
            {
                RevitTCPServerPlugin.Log("Error", ex);
                return ElementId.InvalidElementId;
            }
        }
    }

}
