// The stand-in document that the example host opens: two levels, two rooms on the ground floor
// enclosed by five walls, a door between the rooms, two windows, a desk, a floor, a roof, plan and 3D
// views, phases and the types of all of them. Lengths are in feet, as in Revit.
using System.Collections.Generic;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;

namespace RevitHost
{
    public static class SampleModel
    {
        /// <summary>
        /// Sets the category only when one is given (the families, the view family type, the fill
        /// pattern and the pad type pass null), then sets the name and returns what the document's
        /// AddElement returns. Most callers keep that result and read its Id for later elements, so
        /// an element has to pass through here before others refer to it.
        /// </summary>
        static T Add<T>(Document doc, T e, BuiltInCategory? category, string name) where T : Element
        {
            if (category.HasValue) e.Category = Category.Of(category.Value);
            e.Name = name;
            return doc.AddElement(e);
        }

        /// <summary>
        /// The storage type follows the runtime type of value: a string gives String, an int gives
        /// Integer, a double gives Double, and anything else (an ElementId, or null) gives
        /// ElementId. The parameter type stays Text unless the caller passes Length, Area, Volume,
        /// YesNo or Integer.
        /// </summary>
        static void P(Element e, BuiltInParameter bip, string name, object value, ParameterType type = ParameterType.Text)
        {
            // The literal decides the storage: Building Story's 1 is stored as Integer, while
            // Default Thickness's 1.0 is stored as Double.
            StorageType storage = value is string ? StorageType.String : value is int ? StorageType.Integer : value is double ? StorageType.Double : StorageType.ElementId;
            e.AddParameter(new Parameter(name, storage, value, type, bip));
        }

        /// <summary>
        /// A document with one level and nothing on it.
        /// </summary>
        public static Document CreateEmpty(Application app, string path)
        {
            Document doc = new Document(app, path);
            // The level is added first because the plan view takes its Id.
            Level level = Add(doc, new Level { Elevation = 0 }, BuiltInCategory.OST_Levels, "Level 0");
            doc.ActiveView = Add(doc, new ViewPlan { ViewType = ViewType.FloorPlan, LevelId = level.Id }, BuiltInCategory.OST_Views, "Level 0");
            return doc;
        }

        /// <summary>
        /// The order of steps matters. Types and materials come before the elements that take their
        /// Ids. Walls come before the rooms and openings that name them. Families and symbols come
        /// before instances. Views come last so the Level 0 plan can become the active view.
        /// </summary>
        public static Document Create(Application app, string path)
        {
            Document doc = new Document(app, path);
            P(doc.ProjectInformation, BuiltInParameter.PROJECT_NAME, "Project Name", "Sample office");
            P(doc.ProjectInformation, BuiltInParameter.PROJECT_NUMBER, "Project Number", "2024-001");
            P(doc.ProjectInformation, BuiltInParameter.PROJECT_STATUS, "Project Status", "Design");

            // Only New Construction is passed on below as the created phase of walls, rooms,
            // instances, floor and roof.
            Phase existing = Add(doc, new Phase { SequenceNumber = 1 }, BuiltInCategory.OST_Phases, "Existing");
            Phase newConstruction = Add(doc, new Phase { SequenceNumber = 2 }, BuiltInCategory.OST_Phases, "New Construction");
            // Each level's location point sits at its elevation: Level 1 at 10 ft, which is also
            // the wall height and the room height used below.
            Level level0 = Add(doc, new Level { Elevation = 0, Location = new LocationPoint(XYZ.Zero) }, BuiltInCategory.OST_Levels, "Level 0");
            Level level1 = Add(doc, new Level { Elevation = 10, Location = new LocationPoint(new XYZ(0, 0, 10)) }, BuiltInCategory.OST_Levels, "Level 1");
            foreach (Level level in new[] { level0, level1 })
            {
                // The int 1 is stored as Integer, with the YesNo parameter type.
                P(level, BuiltInParameter.LEVEL_IS_BUILDING_STORY, "Building Story", 1, ParameterType.YesNo);
            }

            Material concrete = Add(doc, new Material(), BuiltInCategory.OST_Materials, "Concrete");
            // A single structural layer of concrete, 0.656 ft thick, equal to the wall type's
            // Width, so the layers add up to the wall width (0.656 × 304.8 ≈ 200 mm, as in the
            // type name).
            CompoundStructure layers = CompoundStructure.CreateSimpleCompoundStructure(new List<CompoundStructureLayer> { new CompoundStructureLayer(0.656, MaterialFunctionAssignment.Structure, concrete.Id) });
            WallType wallType = Add(doc, new WallType { Width = 0.656, Structure = layers, FamilyName = "Basic Wall" }, BuiltInCategory.OST_Walls, "Generic - 200mm");
            FloorType floorType = Add(doc, new FloorType { FamilyName = "Floor" }, BuiltInCategory.OST_Floors, "Generic 300mm");
            P(floorType, BuiltInParameter.FLOOR_ATTR_DEFAULT_THICKNESS_PARAM, "Default Thickness", 1.0, ParameterType.Length);
            RoofType roofType = Add(doc, new RoofType { FamilyName = "Basic Roof" }, BuiltInCategory.OST_Roofs, "Generic - 400mm");
            // The ceiling type and the pad type are not kept in locals; they exist only as
            // document elements.
            Add(doc, new CeilingType { FamilyName = "Compound Ceiling" }, BuiltInCategory.OST_Ceilings, "Plain");
            Add(doc, new BuildingPadType { FamilyName = "Pad" }, null, "Pad 300mm");

            // Walls: the outline 40 x 20 ft and one wall between the two rooms at x = 20.
            XYZ a = new XYZ(0, 0, 0), b = new XYZ(20, 0, 0), c = new XYZ(40, 0, 0), d = new XYZ(40, 20, 0), e = new XYZ(20, 20, 0), f = new XYZ(0, 20, 0);
            Wall[] walls = new Wall[5];
            // The outline runs a (0,0) → c (40,0) → d (40,20) → f (0,20) → a, and the last pair b
            // (20,0) → e (20,20) is the partition. So walls[0] is south, [1] east, [2] north, [3]
            // west and [4] the partition. The room boundaries and opening hosts below rely on this
            // index order.
            XYZ[][] lines = { new[] { a, c }, new[] { c, d }, new[] { d, f }, new[] { f, a }, new[] { b, e } };
            for (int i = 0; i < lines.Length; i++)
            {
                // The type Id is set before Add, so the wall goes in already typed; every wall is
                // based on level0.
                Wall wall = new Wall { LevelId = level0.Id, Location = new LocationCurve(Line.CreateBound(lines[i][0], lines[i][1])), CreatedPhaseId = newConstruction.Id };
                wall.ChangeTypeId(wallType.Id);
                walls[i] = Add(doc, wall, BuiltInCategory.OST_Walls, wallType.Name);
                P(wall, BuiltInParameter.WALL_BASE_CONSTRAINT, "Base Constraint", level0.Id);
                P(wall, BuiltInParameter.WALL_USER_HEIGHT_PARAM, "Unconnected Height", 10.0, ParameterType.Length);
                P(wall, BuiltInParameter.WALL_BASE_OFFSET, "Base Offset", 0.0, ParameterType.Length);
                P(wall, BuiltInParameter.WALL_TOP_OFFSET, "Top Offset", 0.0, ParameterType.Length);
                // The length is the distance between the endpoints: 40 ft for W1 and W3, 20 ft for
                // W2, W4 and W5.
                P(wall, BuiltInParameter.CURVE_ELEM_LENGTH, "Length", lines[i][0].DistanceTo(lines[i][1]), ParameterType.Length);
                // Marks run W1 to W5 in the order of the lines array.
                P(wall, BuiltInParameter.ALL_MODEL_MARK, "Mark", "W" + (i + 1));
                P(wall, BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS, "Comments", "");
                // The area is the length times the 10 ft height, and the volume multiplies that by
                // the 0.656 ft width. For example, W1: 40 × 10 = 400 sq ft, 400 × 0.656 = 262.4 cu
                // ft; W2: 200 sq ft, 131.2 cu ft.
                P(wall, BuiltInParameter.HOST_AREA_COMPUTED, "Area", lines[i][0].DistanceTo(lines[i][1]) * 10, ParameterType.Area);
                P(wall, BuiltInParameter.HOST_VOLUME_COMPUTED, "Volume", lines[i][0].DistanceTo(lines[i][1]) * 10 * 0.656, ParameterType.Volume);
                P(wall, BuiltInParameter.INVALID, "Fire Rating", "F90");
            }

            // The office spans x 0–20 with corners a, b, e, f counter-clockwise; the meeting room
            // spans x 20–40 with b, c, d, e. In both lists the first and third points are opposite
            // corners, which AddRoom uses for the room's location. Each room is bounded by south,
            // north and partition walls, plus the west wall for the office or the east wall for
            // the meeting room.
            Room office = AddRoom(doc, level0, newConstruction, "101", "Office", new List<XYZ> { a, b, e, f }, new List<Element> { walls[0], walls[4], walls[2], walls[3] });
            Room meeting = AddRoom(doc, level0, newConstruction, "102", "Meeting", new List<XYZ> { b, c, d, e }, new List<Element> { walls[0], walls[1], walls[2], walls[4] });

            // Families get no category of their own (null), only FamilyCategory; their symbols
            // carry the category and copy the family name.
            Family doorFamily = Add(doc, new Family { FamilyCategory = Category.Of(BuiltInCategory.OST_Doors) }, null, "Single-Flush");
            FamilySymbol door = Add(doc, new FamilySymbol { Family = doorFamily, FamilyName = doorFamily.Name }, BuiltInCategory.OST_Doors, "0915 x 2134mm");
            // Width and height are set on the door and window types, because AddInstance copies
            // them onto instances. The desk type gets neither.
            P(door, BuiltInParameter.WINDOW_WIDTH, "Width", 3.0, ParameterType.Length);
            P(door, BuiltInParameter.WINDOW_HEIGHT, "Height", 7.0, ParameterType.Length);
            Family windowFamily = Add(doc, new Family { FamilyCategory = Category.Of(BuiltInCategory.OST_Windows) }, null, "Fixed");
            FamilySymbol window = Add(doc, new FamilySymbol { Family = windowFamily, FamilyName = windowFamily.Name }, BuiltInCategory.OST_Windows, "0915 x 1220mm");
            P(window, BuiltInParameter.WINDOW_WIDTH, "Width", 3.0, ParameterType.Length);
            P(window, BuiltInParameter.WINDOW_HEIGHT, "Height", 4.0, ParameterType.Length);
            Family deskFamily = Add(doc, new Family { FamilyCategory = Category.Of(BuiltInCategory.OST_Furniture) }, null, "Desk");
            FamilySymbol desk = Add(doc, new FamilySymbol { Family = deskFamily, FamilyName = deskFamily.Name }, BuiltInCategory.OST_Furniture, "1525 x 762mm");

            // The door sits in the partition at its midpoint (20,10) and leads from office to
            // meeting. It faces +X, toward the meeting room, with its hand along +Y.
            AddInstance(doc, door, BuiltInCategory.OST_Doors, level0, newConstruction, new XYZ(20, 10, 0), walls[4], office, meeting, "D1", XYZ.BasisY, XYZ.BasisX);
            // Windows sit in the south wall at x 10 and x 30, 3 ft above the level. With toRoom
            // null they lead from their room to no room, and they face −Y, away from the building,
            // which lies at y > 0.
            AddInstance(doc, window, BuiltInCategory.OST_Windows, level0, newConstruction, new XYZ(10, 0, 3), walls[0], office, null, "F1", XYZ.BasisX, XYZ.BasisY.Negate());
            AddInstance(doc, window, BuiltInCategory.OST_Windows, level0, newConstruction, new XYZ(30, 0, 3), walls[0], meeting, null, "F2", XYZ.BasisX, XYZ.BasisY.Negate());
            // The desk has no host. Passing office as both room and toRoom makes AddInstance leave
            // FromRoom null.
            AddInstance(doc, desk, BuiltInCategory.OST_Furniture, level0, newConstruction, new XYZ(8, 12, 0), null, office, office, "M1", XYZ.BasisX, XYZ.BasisY);

            // The floor outline is the building outline moved to z = −1, one foot below Level 0,
            // matching Thickness 1 and the type's default thickness of 1.0.
            Floor floor = new Floor { LevelId = level0.Id, Footprint = new List<XYZ> { a, c, d, f }.ConvertAll(p => new XYZ(p.X, p.Y, -1)), Thickness = 1, CreatedPhaseId = newConstruction.Id };
            floor.ChangeTypeId(floorType.Id);
            Add(doc, floor, BuiltInCategory.OST_Floors, floorType.Name);
            P(floor, BuiltInParameter.LEVEL_PARAM, "Level", level0.Id);
            // 800 sq ft is the 40 × 20 outline, written as a fixed value rather than taken from
            // the footprint; the roof below does the same.
            P(floor, BuiltInParameter.HOST_AREA_COMPUTED, "Area", 800.0, ParameterType.Area);
            P(floor, BuiltInParameter.ALL_MODEL_MARK, "Mark", "B1");
            P(floor, BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS, "Comments", "");
            // The roof is based on Level 1 (elevation 10), but its footprint sits at z = 9, with a
            // thickness of 1.3 ft (≈ 396 mm).
            FootPrintRoof roof = new FootPrintRoof { LevelId = level1.Id, Footprint = new List<XYZ> { a, c, d, f }.ConvertAll(p => new XYZ(p.X, p.Y, 9)), Thickness = 1.3, CreatedPhaseId = newConstruction.Id };
            roof.ChangeTypeId(roofType.Id);
            Add(doc, roof, BuiltInCategory.OST_Roofs, roofType.Name);
            P(roof, BuiltInParameter.ROOF_BASE_LEVEL_PARAM, "Base Level", level1.Id);
            P(roof, BuiltInParameter.HOST_AREA_COMPUTED, "Area", 800.0, ParameterType.Area);
            P(roof, BuiltInParameter.ALL_MODEL_MARK, "Mark", "R1");
            P(roof, BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS, "Comments", "");

            // What a project template brings: a view type for plans, a solid fill, a filled region type and a text type.
            Add(doc, new ViewFamilyType { ViewFamily = ViewFamily.FloorPlan }, null, "Floor Plan");
            // The fill pattern is added before the filled region type, because that type takes its
            // Id both as foreground pattern and as a parameter.
            FillPatternElement solid = Add(doc, new FillPatternElement(new FillPattern("Solid fill", FillPatternTarget.Drafting, FillPatternHostOrientation.ToView)), null, "Solid fill");
            FilledRegionType region = Add(doc, new FilledRegionType { ForegroundPatternId = solid.Id }, BuiltInCategory.OST_DetailComponents, "Solid Black");
            P(region, BuiltInParameter.FILLED_REGION_FILL_PATTERN_PARAM, "Foreground Fill Pattern", solid.Id);
            TextNoteType text = Add(doc, new TextNoteType(), BuiltInCategory.OST_TextNotes, "2.5mm Arial");
            P(text, BuiltInParameter.TEXT_FONT, "Text Font", "Arial");
            // 2.5 mm converted to feet: 2.5 / 304.8 ≈ 0.0082 ft.
            P(text, BuiltInParameter.TEXT_SIZE, "Text Size", 2.5 / 304.8, ParameterType.Length);
            foreach (BuiltInParameter flag in new[] { BuiltInParameter.TEXT_STYLE_BOLD, BuiltInParameter.TEXT_STYLE_ITALIC, BuiltInParameter.TEXT_STYLE_UNDERLINE, BuiltInParameter.TEXT_COLOR })
            {
                // Each flag is stored as the int 0 (Integer) and named by the enum member's
                // ToString.
                P(text, flag, flag.ToString(), 0, ParameterType.Integer);
            }
            P(text, BuiltInParameter.LEADER_OFFSET_SHEET, "Leader/Border Offset", 0.0, ParameterType.Length);

            ViewPlan plan0 = Add(doc, new ViewPlan { ViewType = ViewType.FloorPlan, LevelId = level0.Id }, BuiltInCategory.OST_Views, "Level 0");
            // The Level 1 plan and the 3D view are only added; only the Level 0 plan becomes the
            // active view.
            Add(doc, new ViewPlan { ViewType = ViewType.FloorPlan, LevelId = level1.Id }, BuiltInCategory.OST_Views, "Level 1");
            Add(doc, new View3D { ViewType = ViewType.ThreeD }, BuiltInCategory.OST_Views, "{3D}");
            doc.ActiveView = plan0;
            return doc;
        }

        static Room AddRoom(Document doc, Level level, Phase phase, string number, string name, List<XYZ> boundary, List<Element> boundedBy)
        {
            Room room = Add(doc, new Room { LevelId = level.Id, Number = number, Boundary = boundary, BoundingElements = boundedBy, Height = 10, UnboundedHeight = 10, CreatedPhaseId = phase.Id }, BuiltInCategory.OST_Rooms, name);
            // The volume is the Area the room reports just after Add, times its Height of 10, read
            // once here.
            room.Volume = room.Area * room.Height;
            // The location is the midpoint of the first and third boundary points: office a (0,0)
            // and e (20,20) give (10,10); meeting b (20,0) and d (40,20) give (30,10). This lands
            // inside the room only when those two points are opposite corners.
            room.Location = new LocationPoint(boundary[0].Add(boundary[2]).Multiply(0.5));
            P(room, BuiltInParameter.ROOM_NAME, "Name", name);
            P(room, BuiltInParameter.ROOM_NUMBER, "Number", number);
            P(room, BuiltInParameter.ROOM_LEVEL_ID, "Level", level.Id);
            P(room, BuiltInParameter.ROOM_PHASE_ID, "Phase", phase.Id);
            // The upper limit is the room's own level plus a 10 ft offset, so the room's top lies
            // 10 ft above its base, matching Height.
            P(room, BuiltInParameter.ROOM_UPPER_LEVEL, "Upper Limit", level.Id);
            P(room, BuiltInParameter.ROOM_UPPER_OFFSET, "Limit Offset", 10.0, ParameterType.Length);
            P(room, BuiltInParameter.ROOM_LOWER_OFFSET, "Base Offset", 0.0, ParameterType.Length);
            P(room, BuiltInParameter.ROOM_PERIMETER, "Perimeter", room.Perimeter, ParameterType.Length);
            P(room, BuiltInParameter.ROOM_DEPARTMENT, "Department", "Administration");
            P(room, BuiltInParameter.ROOM_OCCUPANCY, "Occupancy", "");
            P(room, BuiltInParameter.ROOM_FINISH_FLOOR, "Floor Finish", "Carpet");
            P(room, BuiltInParameter.ROOM_FINISH_WALL, "Wall Finish", "Paint");
            P(room, BuiltInParameter.ROOM_FINISH_CEILING, "Ceiling Finish", "Plaster");
            P(room, BuiltInParameter.ROOM_FINISH_BASE, "Base Finish", "");
            P(room, BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS, "Comments", "");
            return room;
        }

        static void AddInstance(Document doc, FamilySymbol symbol, BuiltInCategory category, Level level, Phase phase, XYZ point, Element host, Room room, Room toRoom, string mark, XYZ hand, XYZ facing)
        {
            // FromRoom is null when toRoom is the same object as room, and otherwise room. So the
            // door goes office → meeting, each window goes from its room to null, and the desk
            // goes from null to office; Room is always room.
            FamilyInstance instance = new FamilyInstance
            {
                LevelId = level.Id, Location = new LocationPoint(point), Host = host, Room = room, FromRoom = toRoom == room ? null : room, ToRoom = toRoom,
                HandOrientation = hand, FacingOrientation = facing, CreatedPhaseId = phase.Id
            };
            instance.ChangeTypeId(symbol.Id);
            // A door or window is as wide and high as its type says.
            Parameter width = symbol.get_Parameter(BuiltInParameter.WINDOW_WIDTH), height = symbol.get_Parameter(BuiltInParameter.WINDOW_HEIGHT);
            // The size is copied only when the type has both parameters; the desk type has
            // neither, so its instance keeps its own Width and Height.
            if (width != null && height != null)
            {
                instance.Width = width.AsDouble();
                instance.Height = height.AsDouble();
            }
            // Parameters are added after the instance has been added to the document.
            Add(doc, instance, category, symbol.Name);
            P(instance, BuiltInParameter.FAMILY_LEVEL_PARAM, "Level", level.Id);
            P(instance, BuiltInParameter.ALL_MODEL_MARK, "Mark", mark);
            P(instance, BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS, "Comments", "");
            // Only hosted instances (the door and the windows) get a Host Id.
            if (host != null) P(instance, BuiltInParameter.HOST_ID_PARAM, "Host Id", host.Id);
        }
    }
}
