using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Threading;
using System.Threading.Tasks;
using System.Xml.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.UI;
using Xunit;
using Plugin = RevitTCPServerPlugin.RevitTCPServerPlugin;

namespace RevitTCPServerPlugin.Tests
{
    /// <summary>
    /// Each job sent over TCP to the add-in running in the example host, reading the reply XML.
    /// </summary>
    [Collection("server")]
    public class CommandTests
    {
        readonly ServerFixture server;
        public CommandTests(ServerFixture server) { this.server = server; }

        static int Code(XElement reply) { return (int)reply.Attribute("ErrorCode"); }
        static string[] Names(XElement reply) { return reply.Descendants("GInfoCADObject").Select(o => (string)o.Attribute("ObjectName")).ToArray(); }
        static string Field(XElement cadObject, string name)
        {
            XElement field = cadObject.Descendants().FirstOrDefault(f => (string)f.Attribute("CAD_PROPERTY") == name);
            return field == null ? null : (string)field.Attribute("VALUE");
        }
        string Id<T>(string name) where T : Element { return server.ByName<T>(name).Id.IntegerValue.ToString(); }
        static string Cad(XElement reply) { return (string)reply.Element("GInfoCADObject").Attribute("CAD_OBJECT"); }
        static string[] Cads(XElement reply) { return reply.Elements("GInfoCADObject").Select(o => (string)o.Attribute("CAD_OBJECT")).ToArray(); }
        static string Group(string cadObject, string parameter = null)
        {
            return "<CADParamGroupList CadObjectName=\"" + cadObject + "\">" + (parameter == null ? "" : "<Parameter Name=\"" + parameter + "\"/>") + "</CADParamGroupList>";
        }
        static string Change(string id, string name, string value)
        {
            return "<RevitElementToBeChangedOrShown ID=\"" + id + "\"><RevitElementParameter ParameterToBeChanged=\"" + name + "\" NewValueAsString=\"" + value + "\"/></RevitElementToBeChangedOrShown>";
        }
        List<Element> InView<T>() { return new FilteredElementCollector(server.Document, server.Document.ActiveView.Id).OfClass(typeof(T)).ToList(); }
        static string Elements(params string[] ids) { return string.Concat(ids.Select(i => "<RevitElementToBeChangedOrShown ID=\"" + i + "\"/>")); }

        [Fact]
        public void GetInfoListsTheFeaturesInAFramedReply()
        {
            XElement reply = server.Send("<RevitCommand Text=\"GET_INFO\"/>");
            Assert.Equal(0, Code(reply));
            Assert.Equal(101, reply.Descendants("RevitPluginFeature").Count());
            Assert.Equal("2022", (string)reply.Attribute("RevitVersion"));
        }

        [Fact]
        public void LongRepliesArriveInChunksUnderOneByteCount()
        {
            // The whole model with all parameters is far beyond the 20000 characters of one send.
            Action<string> projectName = name =>
            {
                using (Transaction t = new Transaction(server.Document, "Name"))
                {
                    t.Start();
                    server.Document.ProjectInformation.get_Parameter(BuiltInParameter.PROJECT_NAME).Set(name);
                    t.Commit();
                }
            };
            XElement reply;
            projectName("R&D \"North\" <1>");
            try
            {
                reply = server.Command("GET_TREE");
            }
            finally
            {
                projectName("Sample office");
            }
            Assert.True(server.LastReplyLength >= 20000);
            Assert.Equal(0, Code(reply));
            XElement project = reply.Element("GInfoCADObject");
            Assert.Equal("R&D \"North\" <1>", Field(project, "NAME"));
            Assert.Equal(new[] { "Level 0", "Level 1" }, project.Elements("GInfoCADObject").Select(o => (string)o.Attribute("ObjectName")).ToArray());
            Assert.Contains("Office", Names(reply));
        }

        [Fact]
        public void UnknownCommandAnswersCode8()
        {
            XElement reply = server.Command("NO_SUCH_COMMAND");
            Assert.Equal(8, Code(reply));
        }

        [Fact]
        public void BusyServerAnswersCode1AndFinishesTheFirstCommand()
        {
            server.Host.Busy = true;
            Task<XElement> first = Task.Run(() => server.Command("CHECK_ELEMENT_EXISTENCE", "", Elements(Id<Room>("Office"))));
            try
            {
                SpinWait.SpinUntil(() => Plugin.command != null, 10000);
                Assert.Equal(1, Code(server.Send("<RevitCommand Text=\"GET_INFO\"/>")));
            }
            finally
            {
                server.Host.Busy = false;
            }
            Assert.Equal(0, Code(first.Result));
        }

        [Fact]
        public void OpenDialogAnswersCode12()
        {
            server.Host.Ribbon.IsEnabled = false;
            try
            {
                Assert.Equal(12, Code(server.Send("<RevitCommand Text=\"GET_INFO\"/>")));
            }
            finally
            {
                server.Host.Ribbon.IsEnabled = true;
            }
        }

        [Fact]
        public void ApplicationCommandsAnswerWithoutRevit()
        {
            Assert.Equal("Portfile updated.", (string)server.Send("<RevitCommand Text=\"UPDATE_PORT_FILE\"/>").Attribute("ErrorMessage"));
            Assert.Equal(0, Code(server.Send("<RevitCommand Text=\"GET_LAST_SYNC_FROM_REVIT_LOG\"/>")));
            string shared = Path.Combine(server.Folder, "shared.txt");
            Assert.Equal(0, Code(server.Command("SET_SHARED_PARAMETER_PATH", "ImageTargetFilePath=\"" + shared + "\"")));
            Assert.Equal(new[] { shared }, server.Command("GET_SHARED_PARAMETER_PATH").Elements("GInfoCADObject").Select(o => (string)o.Attribute("CAD_OBJECT")));
            Assert.Equal("FALSE", (string)server.Command("IS_VALID_PARAMETERNAME", "ImageTargetFilePath=\"a{b\"").Element("GInfoCADObject").Attribute("CAD_OBJECT"));
            Assert.Equal("TRUE", (string)server.Command("CAN_FILE_BE_OPENED_BY_CURRENT_REVIT").Element("GInfoCADObject").Attribute("CAD_OBJECT"));
        }

        [Fact]
        public void DocumentsAreListedOpenedHiddenSavedAndClosed()
        {
            XElement list = server.Command("LIST_DOCUMENTS");
            Assert.Contains(list.Descendants("RevitDocument"), d => (string)d.Attribute("Path") == server.SamplePath && (bool)d.Attribute("IsActive"));
            Assert.Contains("already opened", (string)server.Command("OPEN_FILE").Attribute("ErrorMessage"));
            Assert.Equal(-1, Code(server.Send("<RevitCommand Text=\"OPEN_FILE\" FilePath=\"" + server.SamplePath + ".txt\"/>")));

            string other = Path.Combine(server.Folder, "Other.rvt");
            File.WriteAllText(other, "");
            Assert.Equal(0, Code(server.Send("<RevitCommand Text=\"OPEN_FILE_HIDDEN\" FilePath=\"" + other + "\"/>")));
            Assert.Contains(server.Host.Application.Documents, d => d.PathName == other);
            // Opened hidden again while it is open hidden: it is open once more.
            Assert.Equal(0, Code(server.Send("<RevitCommand Text=\"OPEN_FILE_HIDDEN\" FilePath=\"" + other + "\"/>")));
            Assert.Single(server.Host.Application.Documents, d => d.PathName == other);
            Assert.Equal(0, Code(server.Send("<RevitCommand Text=\"CLOSE_FILE_WITHOUT_SAVING\" FilePath=\"" + other + "\"/>")));
            Assert.DoesNotContain(server.Host.Application.Documents, d => d.PathName == other);
            Assert.Equal(-1, Code(server.Send("<RevitCommand Text=\"CLOSE_FILE_WITH_SAVING\" FilePath=\"" + other + "\"/>")));

            File.Delete(server.SamplePath);
            Assert.Equal(0, Code(server.Command("SAVE_FILE")));
            Assert.True(File.Exists(server.SamplePath));
            Assert.Equal(0, Code(server.Command("SET_ACTIVE_DOCUMENT")));
        }

        [Fact]
        public void SyncToRevitChangesTheRoomAndIsListedAsChanged()
        {
            server.Command("LIST_CHANGED_OBJECTS");
            Room office = (Room)server.ByName<Room>("Office");
            XElement reply = server.Command("SYNC_FROM_DATABASE_TO_REVIT", "", "<RevitElementToBeChangedOrShown ID=\"" + office.Id.IntegerValue
                + "\" ImageTargetFilePath=\"REVITDBROOM\"><RevitElementParameter ParameterToBeChanged=\"DEPARTMENT\" NewValueAsString=\"Sales\" Type=\"STRING\"/></RevitElementToBeChangedOrShown>");
            Assert.Equal(0, Code(reply));
            SpinWait.SpinUntil(() => Plugin.command == null, 10000);
            Assert.Equal("Sales", office.get_Parameter(BuiltInParameter.ROOM_DEPARTMENT).AsString());
            XElement changed = server.Command("LIST_CHANGED_OBJECTS");
            Assert.Equal(new[] { office.Id.IntegerValue }, changed.Descendants("ModifiedId").Select(i => (int)i));
            Assert.Empty(server.Command("LIST_CHANGED_OBJECTS").Descendants("ModifiedId"));

            XElement back = server.Command("SYNC_FROM_REVIT_TO_DATABASE", "", Elements(office.Id.IntegerValue.ToString()));
            Assert.Equal("Sales", Field(back.Descendants("GInfoCADObject").First(o => (string)o.Attribute("ObjectName") == "Office"), "DEPARTMENT"));
        }

        [Fact]
        public void ElementQueriesAnswerFromTheModel()
        {
            XElement byType = server.Command("GET_ELEMENTS_BY_TYPE", "", "<CADParamGroupList CadObjectName=\"REVITDBROOM\"/>");
            Assert.Equal(new[] { "Office", "Meeting" }, Names(byType));

            XElement status = server.Command("CHECK_ELEMENT_EXISTENCE", "", Elements(Id<Room>("Office"), "7"));
            Assert.Equal(new[] { 1, -1 }, status.Descendants("GInfoCADStatus").Select(s => (int)s.Attribute("CAD_Status")));

            XElement openings = server.Command("GET_WINDOWS_AND_DOORS_BY_ROOM", "", Elements(Id<Room>("Meeting")));
            Assert.Equal(new[] { "0915 x 2134mm", "0915 x 1220mm" }, openings.Descendants("GInfoCADObject").Single(o => (string)o.Attribute("ObjectName") == "Meeting")
                .Elements("GInfoCADObject").Select(o => (string)o.Attribute("ObjectName")).OrderByDescending(n => n));

            XElement inventory = server.Command("GET_INVENTORY_BY_ROOM", "", Elements(Id<Room>("Office")));
            Assert.Contains("Desk, 1525 x 762mm", Names(inventory));

            FamilyInstance f1 = new FilteredElementCollector(server.Document).OfCategory(BuiltInCategory.OST_Windows).WhereElementIsNotElementType().Cast<FamilyInstance>().First();
            XElement similar = server.Command("GET_SIMILAR_OBJECTS", "", Elements(f1.Id.IntegerValue.ToString()));
            Assert.Single(similar.Element("GInfoCADObject").Elements("GInfoCADObject"));

            // The user draws a rectangle around the office.
            Autodesk.Revit.UI.Selection.Selection.RectanglePick = new Outline(new XYZ(-1, -1, -100), new XYZ(20.5, 21, 100));
            XElement picked = server.Command("GET_ELEMENTS_BY_RECTANGULAR_SELECTION");
            Assert.Contains("Office", Names(picked));
            Assert.DoesNotContain("Meeting", Names(picked));
        }

        [Fact]
        public void UdlSyncWritesTheProjectTreeIntoTheAccessDatabase()
        {
            // The client's Access database: the tree node that the model goes under (tb_1), the tables
            // of the next levels, and the field of each that a CAD property fills (tb_def).
            string mdb = Path.Combine(server.Folder, "GInfo.mdb");
            File.WriteAllBytes(mdb, new byte[0]);
            string udl = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + mdb;
            // Without its tables nothing can be written, and the client is told so.
            Assert.Equal(13, Code(server.Command("UDL_SYNC_FROM_REVIT_TO_DATABASE", "UDL=\"" + udl + "\"")));
            string tree = "fid LONG, gid TEXT(50), gid_handle TEXT(50), gid_object TEXT(50), drawing TEXT(255), parent LONG, gi_order LONG, user_created TEXT(50),"
                + " date_created TEXT(50), gi_aks TEXT(255), beschreibung TEXT(255), bezeichnung TEXT(50)";
            Dictionary<string, string> tables = new Dictionary<string, string>
            {
                { "id_info", "tb_name TEXT(50), ID LONG" },
                { "sys_cad_links", "cid LONG, tbid LONG, tbdef_id LONG, gid TEXT(50), gid_handle TEXT(50), drawing TEXT(255), feldname TEXT(50), tbname TEXT(50),"
                    + " cadwert TEXT(255), cadtyp TEXT(50), cad_object TEXT(50), cad_property TEXT(50), gid_linktime TEXT(50), islinked LONG" },
                { "tb_def", "TDID LONG, FELD TEXT(50), thema TEXT(50), cad_object TEXT(50), cad_property TEXT(50), feld_display TEXT(50), feldtype TEXT(50)" },
                { "tb_1", tree }, { "tb_2", tree + ", projektname TEXT(255)" }, { "tb_3", tree + ", geschoss TEXT(255)" }
            };
            using (OleDbStandIn.OleDbConnection db = new OleDbStandIn.OleDbConnection(udl))
            {
                db.Open();
                // Tables as Access makes them: a table, then its fields.
                List<string> sql = tables.SelectMany(t => new[] { "CREATE TABLE " + t.Key }.Concat(t.Value.Split(',').Select(f => "ALTER TABLE " + t.Key + " ADD " + f.Trim()))).ToList();
                sql.AddRange(new[] { "INSERT INTO id_info VALUES ('sys_cad_links', 0)", "INSERT INTO tb_1 (fid, gid, gid_handle, gi_aks) VALUES (1, '', '', 'A1')",
                    "INSERT INTO tb_def VALUES (1, 'projektname', 'tb_2', 'REVITDBPROJECT', 'NAME', 'Name', 'CAD')", "INSERT INTO tb_def VALUES (2, 'geschoss', 'tb_3', 'REVITDBLEVEL', 'LEVELNAME', 'Name', 'CAD')" });
                foreach (string statement in sql)
                {
                    new OleDbStandIn.OleDbCommand(statement, db).ExecuteNonQuery();
                }
            }
            Assert.Equal("Transfer abgeschlossen.", (string)server.Command("UDL_SYNC_FROM_REVIT_TO_DATABASE", "UDL=\"" + udl + "\"").Attribute("ErrorMessage"));
            using (OleDbStandIn.OleDbConnection db = new OleDbStandIn.OleDbConnection(udl))
            {
                db.Open();
                Assert.Equal("Sample office", new OleDbStandIn.OleDbCommand("SELECT projektname FROM tb_2", db).ExecuteScalar());
                Assert.Equal("Level 1", new OleDbStandIn.OleDbCommand("SELECT geschoss FROM tb_3 WHERE fid = 2", db).ExecuteScalar());
                Assert.Equal(2, new OleDbStandIn.OleDbCommand("SELECT count(*) FROM sys_cad_links WHERE cad_property = 'LEVELNAME'", db).ExecuteScalar());
            }
        }

        [Fact]
        public void TypesAndReportsAnswerFromTheModel()
        {
            Assert.Contains("Generic - 400mm", server.Command("GET_ROOF_TYPES").ToString());
            Assert.Contains("Generic 300mm", server.Command("GET_FLOOR_TYPES").ToString());
            Assert.Contains("Plain", server.Command("GET_CEILING_TYPES").ToString());
            Assert.Contains("Pad 300mm", server.Command("GET_BUILDINGPAD_TYPES").ToString());
            Assert.Equal(0.2, double.Parse(Field(server.Command("GET_WALL_TYPES"), "THICKNESS_1")), 3);
            Assert.Equal(new[] { "Office", "Meeting" }, Names(server.Command("GET_REPORT")).Where(n => n == "Office" || n == "Meeting"));
            Assert.Equal(0, Code(server.Command("GET_ROOM_ROOF_REPORT")));
            // The report goes to the documents folder under the document's title.
            string html = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "Sample.html");
            try
            {
                server.Command("WRITE_REPORT");
                Assert.Contains("Office", File.ReadAllText(html));
            }
            finally
            {
                File.Delete(html);
            }
        }

        [Fact]
        public void ExportsWriteTheirFiles()
        {
            string image = Path.Combine(server.Folder, "view.jpg");
            Assert.Equal(0, Code(server.Command("SAVE_IMAGE_FILE", "ImageTargetFilePath=\"" + image + "\"")));
            Assert.True(File.Exists(image));
            string dwf = Directory.CreateDirectory(Path.Combine(server.Folder, "dwf")).FullName;
            Assert.Equal(0, Code(server.Command("EXPORT_DWF", "ImageTargetFilePath=\"" + dwf + "\"")));
            Assert.NotEmpty(Directory.GetFiles(dwf));
            string pic = Path.Combine(server.Folder, "desk.jpg");
            string desk = new FilteredElementCollector(server.Document).OfCategory(BuiltInCategory.OST_Furniture).WhereElementIsNotElementType().First().Id.IntegerValue.ToString();
            Assert.Equal(0, Code(server.Command("SAVE_ELEMENT_PICS", "", "<RevitElementToBeChangedOrShown ID=\"" + desk + "\" ImageTargetFilePath=\"" + pic + "\"/>")));
            Assert.True(File.Exists(pic));

            string plans = Path.Combine(server.Folder, "plans");
            foreach (string format in new[] { "DXF", "JPG", "PDF" })
            {
                Assert.Equal(0, Code(server.Command("EXPORT_" + format, "ImageTargetFilePath=\"" + plans + "\"")));
            }
            Assert.Contains("LINE", File.ReadAllText(Path.Combine(plans, "Sample - Level 0.dxf")));
            Assert.Equal(2, Directory.GetFiles(plans, "Sample - *.jpg").Length);
            Assert.StartsWith("%PDF", File.ReadAllText(Path.Combine(plans, "Sample.pdf")));
            Assert.Equal("TRUE", Cad(server.Command("CAN_EXPORT_PDF")));
        }

        [Fact]
        public void NamesCategoriesAndObjectLinksAnswerFromTheModel()
        {
            Element door = new FilteredElementCollector(server.Document).OfCategory(BuiltInCategory.OST_Doors).WhereElementIsNotElementType().First();
            new UIDocument(server.Document).Selection.SetElementIds(new List<ElementId> { door.Id });
            Assert.Equal("FamilyInstance", Cad(server.Command("GET_CLASSNAME")));
            Assert.Equal("Doors", Cad(server.Command("GET_CATEGORYNAME")));
            Assert.Equal("0915 x 2134mm", Cad(server.Command("GET_TYPENAME")));
            Assert.Equal("REVITDBDOOR", Cad(server.Command("CAD_OBJECT_LINK")));
            Assert.Equal("Room", Cad(server.Command("GET_CLASSNAME_BY_ID", "", Elements(Id<Room>("Office")))));
            Assert.Equal(new[] { "0915 x 1220mm" }, Names(server.Command("GET_TYPENAMES_PER_OBJECT_LINK", "", Group("REVITDBWINDOW"))).Skip(1));
            Assert.Contains(server.Command("GET_PARAMETERNAMES_PER_OBJECT_LINK", "", Group("REVITDBROOM")).Descendants("GInfoFeld"), f => (string)f.Attribute("CAD_PROPERTY") == "Department");
            Assert.Equal(new[] { "Doors" }, Cads(server.Command("GET_CATEGORIES_BY_CADOBJECT_OR_FILTER", "UserParam=\"FamilyInstance(Doors)\"")));
            Assert.Equal(new[] { "Walls" }, Cads(server.Command("GET_CATEGORIES_BY_CADOBJECT_OR_FILTER", "", Group("REVITDBWALL"))));
            Assert.Equal("2", Field(server.Command("GET_CATEGORY_INFO", "UserParam=\"Windows\""), "ELEMENT_COUNT"));
            Assert.Equal("Revit", Cad(server.Command("GET_LICENSE_MODE")));
        }

        [Fact]
        public void ParameterDefinitionsAreAddedToTheSharedFileAndBound()
        {
            // A shared parameter file as Revit writes it, with one definition.
            string shared = Path.Combine(server.Folder, "definitions.txt");
            string[] header = { "# This is a Revit shared parameter file.", "# Do not edit manually.", "*META\tVERSION\tMINVERSION", "META\t2\t1", "*GROUP\tID\tNAME" };
            string exit = "PARAM\t3c0ea5d6-2b1d-4f4e-9a0c-4f1b1c9d0e11\tEscape route\tYESNO\t\t1\t1\t\t1\t0";
            File.WriteAllLines(shared, header.Concat(new[] { "GROUP\t1\tSafety", "*PARAM\tGUID\tNAME\tDATATYPE\tDATACATEGORY\tGROUP\tVISIBLE\tDESCRIPTION\tUSERMODIFIABLE\tHIDEWHENNOVALUE", exit }));
            server.Command("SET_SHARED_PARAMETER_PATH", "ImageTargetFilePath=\"" + shared + "\"");
            Assert.Equal("TRUE", Cad(server.Command("IS_PARAMETER_DEFINITION_ALREADY_PRESENT", "ImageTargetFilePath=\"Escape route\"")));
            Assert.Equal("FALSE", Cad(server.Command("IS_PARAMETER_DEFINITION_ALREADY_PRESENT", "ImageTargetFilePath=\"Fire class\"")));
            Assert.Equal(0, Code(server.Command("ADD_PARAMETER_DEFINITIONS", "", Group("REVITDBROOM", "Fire class"))));
            Assert.Equal("TRUE", Cad(server.Command("IS_PARAMETER_DEFINITION_ALREADY_PRESENT", "ImageTargetFilePath=\"Fire class\"")));
            string[] lines = File.ReadAllLines(shared);
            Assert.Equal(header, lines.Take(5));
            Assert.Contains(exit, lines);
            Assert.Contains(lines, l => l.StartsWith("*PARAM\tGUID\tNAME\tDATATYPE"));
            Assert.Contains(lines, l => l.StartsWith("PARAM\t") && l.Split('\t')[2] == "Fire class");
            Assert.NotNull(server.ByName<Room>("Meeting").LookupParameter("Fire class"));
            Assert.Contains(server.Command("GET_AVAILABLE_EXTERNAL_PARAMS_PER_CATEGORY", "", Group("REVITDBROOM")).Descendants("GInfoFeld"), f => (string)f.Attribute("CAD_PROPERTY") == "Fire class");
            Assert.Empty(server.Command("GET_AVAILABLE_EXTERNAL_PARAMS_PER_CATEGORY", "", Group("REVITDBDOOR")).Descendants("GInfoFeld"));
        }

        [Fact]
        public void ViewsAreListedScaledAndMuMViewsManaged()
        {
            Assert.Equal(new[] { "Level 0", "Level 1" }, Names(server.Command("LIST_PLANS")));
            Assert.Contains("{3D}", Names(server.Command("LIST_VIEWS")));
            Assert.Equal("FloorPlan", Cad(server.Command("GET_CURRENT_VIEW_TYPE")));
            Assert.Contains("Office", Names(server.Command("GET_VIEW_HANDLES")));
            Assert.Equal("50", Cad(server.Command("SET_CURRENT_SCALE", "ImageTargetFilePath=\"50\"")));
            Assert.Equal("50", Cad(server.Command("GET_CURRENT_SCALE")));
            server.Command("SET_CURRENT_SCALE", "ImageTargetFilePath=\"100\"");

            string plan0 = Id<ViewPlan>("Level 0");
            Assert.Equal(new[] { "MuM_0", "MuM_3.05" }, Names(server.Command("CREATE_MUM_VIEW")));
            Assert.Equal(2, Names(server.Command("CREATE_MUM_VIEW")).Length);
            Assert.Equal(0, Code(server.Command("ACTIVATE_MUM_VIEW", "", Elements(Id<Level>("Level 1")))));
            Assert.Equal("MuM_3.05", server.Document.ActiveView.Name);
            server.Command("SET_VIEW_PLAN", "", Elements(plan0));
            server.Command("DELETE_MUM_VIEW");
            Assert.DoesNotContain(new FilteredElementCollector(server.Document).OfClass(typeof(ViewPlan)), v => v.Name.StartsWith("MuM"));
        }

        [Fact]
        public void ElementsAreSelectedLinkedDeletedAndMeasured()
        {
            string office = Id<Room>("Office"), meeting = Id<Room>("Meeting");
            Assert.Equal(new[] { "Office", "Meeting" }, Names(server.Command("SELECT_ELEMENTS", "", Elements(office, meeting))));
            Assert.Equal(new[] { "Meeting" }, Names(server.Command("UNSELECT_ELEMENTS", "", Elements(office))));

            server.Command("DRAW_LINE_IN_VIEW", "", Elements(office, meeting));
            DetailCurve line = (DetailCurve)InView<DetailCurve>().Single();
            Assert.Equal(20, line.GeometryCurve.Length, 6);
            XElement deleted = server.Command("DELETE_ELEMENTS", "", Elements(line.Id.IntegerValue.ToString(), "7"));
            Assert.Equal(new[] { 1, -1 }, deleted.Descendants("GInfoCADStatus").Select(s => (int)s.Attribute("CAD_Status")));
            Assert.Empty(InView<DetailCurve>());

            XElement areas = server.Command("GET_WALL_AREAS");
            Assert.Equal(5, areas.Elements("GInfoCADObject").Count());
            Assert.Equal(new[] { "0915 x 2134mm", "0915 x 1220mm", "0915 x 1220mm", "1525 x 762mm" }, Names(server.Command("GET_ALL_ELEMENTS")));
        }

        [Fact]
        public void ColorSchemesInfoBoxesAndLegendsAreDrawnAndRemoved()
        {
            View plan = server.Document.ActiveView;
            string door = new FilteredElementCollector(server.Document).OfCategory(BuiltInCategory.OST_Doors).WhereElementIsNotElementType().First().Id.IntegerValue.ToString();
            server.Command("DRAW_COLOR_SCHEME", "", Change(Id<Room>("Office"), "Offices", "255000000") + Change(door, "Doors", "000000255"));
            // The office's filled region, and per legend entry a square, a text and the frame of four lines.
            Assert.True(InView<FilledRegion>().First().get_BoundingBox(plan).Max.IsAlmostEqualTo(new XYZ(20, 20, 0)));
            Assert.Equal(255, plan.GetElementOverrides(new ElementId(int.Parse(door))).ProjectionLineColor.Blue);
            Assert.Equal(new[] { "Offices", "Doors" }, InView<TextNote>().Cast<TextNote>().Select(t => t.Text));
            Assert.Equal(2 + 2 + 4, server.Command("GET_LEGEND_HANDLES").Elements("GInfoCADObject").Count());

            Autodesk.Revit.UI.Selection.Selection.PointPicks.Enqueue(new XYZ(100, 100, 0));
            server.Command("ADJUST_LEGEND_ORIGIN");
            Assert.True(((TextNote)InView<TextNote>().First()).Coord.IsAlmostEqualTo(new XYZ(100 + 8 * 100 / 304.8, 100, 0)));
            server.Command("UNDO_COLOR_SCHEME");
            Assert.Empty(InView<FilledRegion>());
            Assert.Null(plan.GetElementOverrides(new ElementId(int.Parse(door))).ProjectionLineColor);

            server.Command("DRAW_INFO_BOXES", "", Change(Id<Room>("Meeting"), "Area", "40 m²"));
            TextNote box = (TextNote)InView<TextNote>().Single();
            Assert.Equal("Area: 40 m²", box.Text);
            Assert.Equal(30, (box.get_BoundingBox(plan).Min.X + box.get_BoundingBox(plan).Max.X) / 2, 6);
            server.Command("UNDO_INFO_BOXES");
            Assert.Empty(InView<TextNote>());

            foreach (XYZ p in new[] { new XYZ(0, 10, 0), new XYZ(3.048, 0, 0) }) Autodesk.Revit.UI.Selection.Selection.PointPicks.Enqueue(p);
            Assert.Equal("0.93", Cad(server.Command("PICK_LEGEND_WIDTH")));
            server.Command("CLEAR_LEGEND_ORIGIN");
        }

        [Fact]
        public void StampsAndTheirLegendAreCreatedMovedAndDeleted()
        {
            View plan = server.Document.ActiveView;
            string office = Id<Room>("Office");
            XElement stamps = server.Command("CREATE_STAMPS", "", "<RevitElementToBeChangedOrShown ID=\"" + office + "\"><RevitElementParameter ParameterToBeChanged=\"Number\" NewValueAsString=\"101\"/>"
                + "<RevitElementParameter ParameterToBeChanged=\"Use\" NewValueAsString=\"Office\"/></RevitElementToBeChangedOrShown>");
            Group stamp = (Group)server.Document.GetElement(new ElementId((int)stamps.Descendants("GInfoCADObject").Last().Attribute("CAD_HANDLE")));
            List<TextNote> lines = stamp.GetMemberIds().Select(server.Document.GetElement).Cast<TextNote>().ToList();
            Assert.Equal(new[] { "101", "Office" }, lines.Select(t => t.Text));
            Assert.True(lines[0].Coord.IsAlmostEqualTo(new XYZ(10, 10, 5)));
            Assert.Equal(new[] { "Number", "Use" }, InView<TextNote>().Cast<TextNote>().Select(t => t.Text).Except(lines.Select(t => t.Text)));

            Autodesk.Revit.UI.Selection.Selection.PointPicks.Enqueue(new XYZ(5, 15, 0));
            server.Command("ADJUST_STAMP_ORIGIN", "", Elements(office));
            Assert.True(lines[0].Coord.IsAlmostEqualTo(new XYZ(5, 15, 0)));
            Autodesk.Revit.UI.Selection.Selection.PointPicks.Enqueue(new XYZ(60, 0, 0));
            server.Command("ADJUST_STAMP_LEGEND_ORIGIN");
            Assert.Contains(InView<TextNote>().Cast<TextNote>(), t => t.Text == "Number" && t.Coord.IsAlmostEqualTo(new XYZ(60, 0, 0)));

            server.Command("DELETE_STAMPS");
            Assert.Empty(InView<TextNote>());
            server.Command("CLEAR_STAMP_ORIGIN", "", Elements(office));
            server.Command("CLEAR_STAMP_LEGEND_ORIGIN");
            server.Command("CREATE_STAMPS", "", Change(office, "Number", "101"));
            Assert.True(InView<TextNote>().Cast<TextNote>().First().Coord.IsAlmostEqualTo(new XYZ(10, 10, 5)));
            server.Command("DELETE_STAMPS");
        }

        [DllImport("user32")]
        static extern IntPtr GetForegroundWindow();

        [Fact]
        public void RevitWindowIsShownTiledZoomedAndClosed()
        {
            Assert.Equal(0, Code(server.Command("SHOW_REVIT_WINDOW")));
            Assert.Equal(server.Host.UIControlledApplication.MainWindowHandle, GetForegroundWindow());
            server.Command("ZOOM_REVIT_WINDOWS");
            Assert.True(server.Document.ActiveView.CropBox.Max.IsAlmostEqualTo(new XYZ(40.328, 20.328, 10), 1e-3));
            server.Command("TILE_REVIT_WINDOWS");
            Assert.Equal("Revit is closing.", (string)server.Command("KILLREVIT").Attribute("ErrorMessage"));
            Assert.True(server.Host.Exited.WaitOne(10000));
            Assert.Equal(new[] { PostableCommand.TileWindows, PostableCommand.ExitRevit }, server.Host.RanCommands.ToArray());
        }

        [Fact]
        public void FileStatusAnswersFromTheOpenDocuments()
        {
            XElement status = server.Command("GET_FILE_STATUS");
            Assert.Equal(new[] { "TRUE", "TRUE", "TRUE" }, new[] { "EXISTS", "IS_OPENED", "IS_ACTIVE" }.Select(f => Field(status, f)));
            Assert.Equal("FALSE", Cad(server.Send("<RevitCommand Text=\"GET_FILE_OPENING_STATUS\" FilePath=\"" + Path.Combine(server.Folder, "None.rvt") + "\"/>")));
            XElement sharing = server.Command("GET_FILE_WORKSHARING_STATUS", "", Elements(Id<Room>("Office")));
            Assert.Equal("FALSE", Cad(sharing));
            Assert.Equal(1, (int)sharing.Element("GInfoCADStatus").Attribute("CAD_Status"));
        }


        [Fact]
        public void ShowElementsSelectsThemInRevit()
        {
            string door = new FilteredElementCollector(server.Document).OfCategory(BuiltInCategory.OST_Doors).WhereElementIsNotElementType().First().Id.IntegerValue.ToString();
            Assert.Equal(0, Code(server.Command("SHOW_ELEMENTS", "", Elements(door))));
            Assert.Equal(new[] { int.Parse(door) }, new UIDocument(server.Document).Selection.GetElementIds().Select(i => i.IntegerValue));
            Assert.Equal(0, Code(server.Command("DISPLAY_DATA_IN_REVIT")));
            Assert.Equal(0, Code(server.Command("DELETE_DIAGRAMS_IN_REVIT")));
        }

        [Fact]
        public void ReportButtonWritesTheRoomReport()
        {
            string html = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "Sample.html");
            try
            {
                string message = "";
                new Command_ExportFaces().Execute(new ExternalCommandData(new UIApplication(server.Host.Application)), ref message, new ElementSet());
                string report = File.ReadAllText(html);
                Assert.Contains("Meeting", report);
                // Each room side without an opening is 20 x 10 ft, two triangles of half of it each.
                Assert.DoesNotContain("24.15", report);
                Assert.Equal(2 * 2 * 2, System.Text.RegularExpressions.Regex.Matches(report, @"\(6\.82 m x 2\.73 m\):2=<br/><br/>9\.29 m&sup2;").Count);
                Assert.Contains("Summe Raumseite</td><td width=\"104\">18.58 m&sup2;", report);
            }
            finally
            {
                File.Delete(html);
            }
        }

        [Fact]
        public void ElementQueriesAnswerTheParametersAsked()
        {
            XElement windows = server.Command("GET_ELEMENTS_BY_TYPE", "", Group("REVITDBWINDOW", "WINDOWNUMBER"));
            Assert.Equal(new[] { "F1", "F2" }, windows.Elements("GInfoCADObject").Select(w => Field(w, "WINDOWNUMBER")));
            // Without a list every parameter of its kind, once.
            XElement window = server.Command("GET_TREE").Descendants("GInfoCADObject").First(o => (string)o.Attribute("CAD_OBJECT") == "REVITDBWINDOW");
            Assert.Single(window.Elements("GInfoFeld"), f => (string)f.Attribute("CAD_PROPERTY") == "WINDOWNUMBER");
        }

        [Fact]
        public void SyncToRevitRenamesTheRoom()
        {
            string office = Id<Room>("Office");
            Func<string, string> rename = name => "<RevitElementToBeChangedOrShown ID=\"" + office + "\" ImageTargetFilePath=\"REVITDBROOM\"><RevitElementParameter ParameterToBeChanged=\"ROOMNAME\" NewValueAsString=\"" + name + "\" Type=\"STRING\"/></RevitElementToBeChangedOrShown>";
            try
            {
                server.Command("SYNC_FROM_DATABASE_TO_REVIT", "", rename("Buero"));
                SpinWait.SpinUntil(() => Plugin.command == null, 10000);
                Assert.Contains("Buero", Names(server.Command("GET_TREE")));
            }
            finally
            {
                server.Command("SYNC_FROM_DATABASE_TO_REVIT", "", rename("Office"));
                SpinWait.SpinUntil(() => Plugin.command == null, 10000);
            }
        }

        [Fact]
        public void WallAreasLeaveOutTheOpenings()
        {
            // Wall W1 (40 x 10 ft) holds the windows F1 and F2 (3 x 4 ft), wall W5 (20 x 10 ft) the door D1 (3 x 7 ft).
            XElement areas = server.Command("GET_WALL_AREAS");
            XElement w1 = areas.Elements("GInfoCADObject").First(), w5 = areas.Elements("GInfoCADObject").Last();
            Assert.Equal(new[] { "34.93", "37.16" }, new[] { Field(w1, "AREA"), Field(w1, "AREA_WITHOUT_OPENINGS") });
            Assert.Equal(new[] { "16.63", "18.58" }, new[] { Field(w5, "AREA"), Field(w5, "AREA_WITHOUT_OPENINGS") });
            // The office's side of W1 holds F1: 200 - 12 sq ft.
            XElement office = server.Command("GET_REPORT", "", Elements(Id<Room>("Office"))).Element("GInfoCADObject");
            Assert.Equal("17.47", Field(office.Elements("GInfoCADObject").First(), "AREA_WALL_SIDE_SUM"));
            Assert.Equal("71.26", Field(office, "AREA_WALL_SUM"));
        }

        [Fact]
        public void SetActiveDocumentActivatesItsViewWindow()
        {
            string other = Path.Combine(server.Folder, "Active.rvt");
            File.WriteAllText(other, "");
            server.Host.Open(other);
            try
            {
                Func<string> active = () => (string)server.Command("LIST_DOCUMENTS").Descendants("RevitDocument").Single(d => (bool)d.Attribute("IsActive")).Attribute("Path");
                Assert.Equal(other, active());
                Assert.Equal(0, Code(server.Command("SET_ACTIVE_DOCUMENT")));
                Assert.Equal(server.SamplePath, active());
            }
            finally
            {
                server.Send("<RevitCommand Text=\"CLOSE_FILE_WITHOUT_SAVING\" FilePath=\"" + other + "\"/>");
                server.Command("SET_ACTIVE_DOCUMENT");
            }
        }

        [Fact]
        public void ShowElementsAndBlinkShowsTheViewWithAndWithoutThem()
        {
            Func<ImageOverlayDlg> open = () =>
            {
                try { return System.Windows.Forms.Application.OpenForms.OfType<ImageOverlayDlg>().FirstOrDefault(); }
                catch (InvalidOperationException) { return null; }
            };
            Assert.Equal(0, Code(server.Command("SHOW_ELEMENTS_AND_BLINK", "", Elements(Id<Room>("Office")))));
            ImageOverlayDlg blink = null;
            Assert.True(SpinWait.SpinUntil(() => (blink = open()) != null, 10000));
            // The pictures of the view's window: the office's outline is in the selection's blue in the first only.
            Func<string, bool> blue = field =>
            {
                System.Drawing.Bitmap picture = (System.Drawing.Bitmap)typeof(ImageOverlayDlg).GetField(field, System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(blink);
                return Enumerable.Range(0, picture.Width).Any(x => picture.GetPixel(x, picture.Height * 3 / 4).ToArgb() == System.Drawing.Color.Blue.ToArgb());
            };
            Assert.True(blue("imageWithSelection"));
            Assert.False(blue("imageWithoutSelection"));
            Assert.True(SpinWait.SpinUntil(() => open() == null, 20000));
        }

        [Fact]
        public void StoppedServerFreesItsPortAndDoesNotWaitForAnIdleClient()
        {
            System.Net.Sockets.TcpListener probe = new System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0);
            probe.Start();
            int port = ((System.Net.IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            TcpServer tcpServer = new TcpServer(port, 1024);
            ManualResetEvent received = new ManualResetEvent(false);
            tcpServer.OnDataReceived += (client, data) => received.Set();
            tcpServer.Start(1);
            using (System.Net.Sockets.TcpClient idle = new System.Net.Sockets.TcpClient("127.0.0.1", port))
            {
                // One byte, then nothing more.
                idle.GetStream().WriteByte((byte)'1');
                Assert.True(received.WaitOne(10000));
                Assert.True(Task.Run(() => tcpServer.Stop()).Wait(10000));
            }
            Assert.Throws<System.Net.Sockets.SocketException>(() => new System.Net.Sockets.TcpClient("127.0.0.1", port));
        }

        [Fact]
        public void RulesSelectByTheirOperator()
        {
            Func<string, string[]> marks = rule => server.Command("GET_FURNITURE_EQUIPMENT_BY_USER_PARAM", "UserParam=\"" + rule + "\"").Elements("GInfoCADObject")
                .Select(o => server.Document.GetElement(new ElementId((int)o.Attribute("CAD_HANDLE"))).get_Parameter(BuiltInParameter.ALL_MODEL_MARK).AsString()).OrderBy(m => m).ToArray();
            Assert.Equal(new[] { "D1", "F2", "M1" }, marks("[Mark!=F1]"));
            Assert.Equal(new[] { "F1", "F2" }, marks(@"[Mark(REGEX)^F\d$]"));
        }

        [Fact]
        public void ElementFieldsMeasureTheModel()
        {
            Func<string, string, XElement[]> query = (cadObject, parameters) => server.Command("GET_ELEMENTS_BY_TYPE", "", "<CADParamGroupList CadObjectName=\"" + cadObject + "\">"
                + string.Concat(parameters.Split(',').Select(p => "<Parameter Name=\"" + p + "\"/>")) + "</CADParamGroupList>").Elements("GInfoCADObject").ToArray();
            // Wall W2 (20 ft) meets W1 and W3 at right angles: half of each one's 0.656 ft off.
            XElement w2 = query("REVITDBWALL", "WALLNUMBER,NET_LENGTH").Single(w => Field(w, "WALLNUMBER") == "W2");
            Assert.Equal("5.8960512", Field(w2, "NET_LENGTH"));
            // The desk's box is 3 ft along x and 1 ft along y, 7 ft high.
            XElement desk = query("REVITDBEQUIPMENT", "WIDTH,HEIGHT").Single();
            Assert.Equal(new[] { "0.9144", "0.3048" }, new[] { Field(desk, "WIDTH"), Field(desk, "HEIGHT") });
            // The office's point (10, 10) ft lies 3.048 m north and east of the site.
            Assert.Equal("0.00002742N / 0.00002742E / 0 m", Field(query("REVITDBROOM", "GPS").First(), "GPS"));
            // A project in feet gets every length in feet.
            Plugin.isMetric = false;
            try
            {
                desk = query("REVITDBEQUIPMENT", "WIDTH,BBOX_HEIGHT").Single();
                Assert.Equal(new[] { "3", "7" }, new[] { Field(desk, "WIDTH"), Field(desk, "BBOX_HEIGHT") });
            }
            finally
            {
                Plugin.isMetric = true;
            }
        }

        [Fact]
        public void EachObjectIsListedOnce()
        {
            // A level lists its rooms, and among its areas (spatial elements) no room again.
            Assert.Single(Names(server.Command("GET_TREE")), n => n == "Office");
            XElement byType = server.Command("GET_ELEMENTS_BY_TYPE", "", Group("REVITDBDESIGNOPTION") + Group("REVITDBROOM", "ROOMNAME"));
            Assert.Equal(new[] { "REVITDBDESIGNOPTION", "REVITDBROOM", "REVITDBROOM" }, Cads(byType));
        }

        [Fact]
        public void SyncFromRevitReadsTheRequestedFile()
        {
            string other = Path.Combine(server.Folder, "Hidden.rvt");
            File.WriteAllText(other, "");
            server.Send("<RevitCommand Text=\"OPEN_FILE_HIDDEN\" FilePath=\"" + other + "\"/>");
            try
            {
                Document hidden = server.Host.Application.Documents.Cast<Document>().Single(d => d.PathName == other);
                string level = new FilteredElementCollector(hidden).OfClass(typeof(Level)).First().Id.IntegerValue.ToString();
                XElement reply = server.Send("<RevitCommand Text=\"SYNC_FROM_REVIT_TO_DATABASE\" FilePath=\"" + other + "\">" + Elements(level) + "</RevitCommand>");
                XElement synced = reply.Elements("GInfoCADObject").First(o => (string)o.Attribute("CAD_HANDLE") == level);
                Assert.Equal(new[] { "REVITDBLEVEL", "Level 0" }, new[] { (string)synced.Attribute("CAD_OBJECT"), (string)synced.Attribute("ObjectName") });
            }
            finally
            {
                server.Send("<RevitCommand Text=\"CLOSE_FILE_WITHOUT_SAVING\" FilePath=\"" + other + "\"/>");
            }
        }

        [Fact]
        public void ThinLinesAreSwitchedInRevitsToolbar()
        {
            Assert.Equal(0, Code(server.Command("SET_THIN_LINES", "ImageTargetFilePath=\"TRUE\"")));
            Assert.Equal(System.Windows.Automation.ToggleState.On, server.Host.ThinLines.ToggleState);
            Assert.Equal("TRUE", Cad(server.Command("GET_THIN_LINES")));
            server.Command("SET_THIN_LINES", "ImageTargetFilePath=\"FALSE\"");
            Assert.Equal("FALSE", Cad(server.Command("GET_THIN_LINES")));
        }
    }
}
