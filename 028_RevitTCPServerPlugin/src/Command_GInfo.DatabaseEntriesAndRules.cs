/*
 * Stores CAD objects taken from a Revit model as rows of an OleDb database, and selects Revit
 * elements from filter strings. WriteEntryInToDB takes the next id from the id_info counter table
 * through GetNewID and inserts the object into the level table "TB_" + nodeLevel. Then, for each
 * property that tb_def defines, it adds a sys_cad_links row and copies the value into that table's
 * mapped column. The smaller getters return the first matching value of one column.
 * GetCommonElements reads a filter string and sends it to a category, class,
 * "Class(Category|value)" or bracketed parameter-rule search. The bracketed form goes to
 * GetElementsByRule, which compares values through GetDouble, GetInt and the IsEqual overloads.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Sockets;
using System.Text.RegularExpressions;
using OleDbStandIn;

using System.Reflection;
using System.Globalization;
using System.ComponentModel;

using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Selection;
using Autodesk.Revit.DB;
using Autodesk.Revit.Attributes;

using RevitTCPServerPlugin;
using RevitObjects;

namespace RevitTCPServerPlugin
{
    public partial class Command_GInfo : IExternalCommand
    {
        //------------------------------
        //WRITE ENTRY INTO TABLE
        //-------------------------------
        private int WriteEntryInToDB(OleDbConnection conn, GInfoCADObject gInfoCADObject,
            int nodeLevel, string projectPath, int parent, string user, int displayedNumbers, bool formatIt, int ordinal, string gi_aks_Parent)
        {
            // Any exception in the insert or link steps is logged with the object's handle and
            // name, and -1 is returned. Rows written before the failure stay in the database.
            try
            {
                string bezeichnung = "";
                // Holds the new fid from GetNewID. It is the value returned on success, and it is
                // also appended to the GI_AKS key and the GID.
                int result = -1;
                string cadTyp = "REVIT";
                int gi_order = 0;
                // The level table is chosen from the node level only, so nodeLevel 2 writes into
                // "TB_2". The same name is used as "thema" when tb_def is searched.
                int tableIndex = 0 + nodeLevel;
                string tableName = "TB_" + tableIndex;
                string thema = tableName;
                // The id is reserved before the INSERT, so the counter in id_info is already
                // advanced even if the insert later fails. If GetNewID fails it returns -1, and
                // that value is written as fid.
                int id = GetNewID(tableName, conn);
                result = id;

                string formatstring = "";
                // With formatIt, the ordinal is zero-padded to displayedNumbers digits. For
                // example, 3 digits and ordinal 7 build the format "000" and give "007". A larger
                // ordinal is not cut, so 1234 stays "1234".
                if (formatIt)
                {
                    formatstring = "";
                    // When displayedNumbers is 0 or less, the format is "{0:}", which prints the
                    // ordinal with no padding.
                    for (int index = 0; index < displayedNumbers; index++)
                    {
                        formatstring += "0";
                    }

                    bezeichnung = String.Format("{0:" + formatstring + "}", ordinal);
                }
                // The object name is appended after a space when a number prefix exists, so "007"
                // and "Door" become "007 Door". The combined label is cut to its first 25
                // characters. With a null name, the label is only the number prefix, or "" when
                // formatIt is false.
                if (gInfoCADObject.objectName != null)
                {
                    if (bezeichnung != "")
                    {
                        bezeichnung += " ";
                    }
                    bezeichnung += gInfoCADObject.objectName;

                    if (bezeichnung.Length > 25)
                    {
                        bezeichnung = bezeichnung.Substring(0, 25);
                    }
                }

                // The hierarchy key is the parent's key, followed by the letter that
                // getLetterByLevel gives for the next level, followed by the new id. Each child
                // therefore extends its parent's key.
                string strGIAKS = gi_aks_Parent + getLetterByLevel(tableIndex+1) + result;
                
                // For id 12 at level 2, this gives "12.2_2". It is only a first guess, and it is
                // replaced below if the table already holds a gid for this handle and key.
                string strGID = result + "." + tableIndex + "_" + tableIndex;
                // "G" is the general date/time pattern of the current culture, so the stored text
                // depends on the machine's regional settings.
                string timeText = String.Format("{0:G}", System.DateTime.Now);
                gi_order = 0;
                // fid, parent and gi_order are written straight into the SQL text as integers. The
                // nine "?" placeholders are filled in the order of the AddWithValue calls below,
                // so the columns and the parameters must be reordered together.
                string query = "INSERT INTO " + tableName + " ( "
                   + " fid, gid, gid_handle, gid_object, drawing, parent, gi_order, user_created, date_created, " +
                   " gi_aks, beschreibung, bezeichnung " + " ) VALUES ( " + id + ",?,?,?,?," +
                   parent + "," + gi_order + ",?,?,?,?,?" + ")";

                OleDbCommand myCommand = new OleDbCommand(query, conn);
                // Each text value passes through ToDbText, so null handles, names or paths are
                // stored as empty strings and not as null parameters.
                myCommand.Parameters.AddWithValue("?", ToDbText(strGID));
                myCommand.Parameters.AddWithValue("?", ToDbText(gInfoCADObject.cadHandle));
                myCommand.Parameters.AddWithValue("?", ToDbText(gInfoCADObject.cadObject));
                myCommand.Parameters.AddWithValue("?", ToDbText(projectPath));
                myCommand.Parameters.AddWithValue("?", ToDbText(user));
                myCommand.Parameters.AddWithValue("?", ToDbText(timeText));
                myCommand.Parameters.AddWithValue("?", ToDbText(strGIAKS));
                myCommand.Parameters.AddWithValue("?", ToDbText(gInfoCADObject.typenGruppe));
                myCommand.Parameters.AddWithValue("?", ToDbText(bezeichnung));
                // executing the command
                myCommand.ExecuteNonQuery();


                //Get gid of tableName
                string foundGid = GetGIDFromTable(conn, tableName, gInfoCADObject.cadHandle, strGIAKS);
                // The gid read back from the table, when found, is the one written into every link
                // row for this object.
                if (foundGid != null)
                {
                    strGID = foundGid;
                }

                // Each property is handled on its own. Properties that have no tb_def entry for
                // this object type and table get no link row and no column update.
                if (gInfoCADObject.parameters != null)
                {
                    int count = 0;

                    foreach (GInfoFeld field in gInfoCADObject.parameters)
                    {
                        count++;

                        string glt = Get_GID_Linkktime(System.DateTime.Now);
                        int iTB_DEF_ID = GetTB_DEF_ID_BY(conn, gInfoCADObject.cadObject, field.cadProperty, thema);
                        // GetTB_DEF_ID_BY reports a missing definition with a value below 0. Only
                        // defined properties advance the shared idcurrent_CID counter.
                        if (iTB_DEF_ID > -1)
                        {
                            // idcurrent_CID is a class field, not read from the database. It
                            // becomes the cid of the new link row and keeps rising across calls on
                            // the same instance.
                            idcurrent_CID++;
                            //INSERT INTO sys_cad_links
                            int linkedID = id;
                            string linkedtGID = strGID;
                            int isLinked = 1;
                            string feldName = "";
                            feldName = GetTB_DEF_FELD_BY(conn, gInfoCADObject.cadObject, field.cadProperty, thema);
                            string valueString = field.value;
                            // For DOUBLE fields, only the text copy in sys_cad_links gets commas
                            // instead of dots, so "2.5" is stored there as "2,5". The typed column
                            // update below still parses the original field.value.
                            if (field.feldart == "DOUBLE")
                            {
                                valueString = field.value.Replace(".", ",");
                            }
                            // cid, tbid, tbdef_id and islinked are written into the SQL text. The
                            // ten "?" values follow in the order of the columns gid through
                            // gid_linktime.
                            string query2 = "INSERT INTO sys_cad_links ( " + " cid, tbid, tbdef_id, gid, gid_handle, drawing, " +
                                " feldname, tbname, cadwert, cadtyp,  " + "" +
                           " cad_object, cad_property, gid_linktime, islinked " +
                           " " + " ) VALUES ( " + idcurrent_CID + "," + linkedID + "," + iTB_DEF_ID + ",?,?,?,?,?,?,?,?,?,?," + isLinked + " )";
                            OleDbCommand myCommand2 = new OleDbCommand(query2, conn);
                            myCommand2.Parameters.AddWithValue("?", ToDbText(linkedtGID));
                            myCommand2.Parameters.AddWithValue("?", ToDbText(gInfoCADObject.cadHandle));
                            myCommand2.Parameters.AddWithValue("?", ToDbText(projectPath));
                            myCommand2.Parameters.AddWithValue("?", ToDbText(feldName));
                            myCommand2.Parameters.AddWithValue("?", ToDbText(tableName));
                            myCommand2.Parameters.AddWithValue("?", ToDbText(valueString));
                            myCommand2.Parameters.AddWithValue("?", ToDbText(cadTyp));
                            myCommand2.Parameters.AddWithValue("?", ToDbText(gInfoCADObject.cadObject));
                            myCommand2.Parameters.AddWithValue("?", ToDbText(field.cadProperty));
                            myCommand2.Parameters.AddWithValue("?", ToDbText(glt));
                            myCommand2.ExecuteNonQuery();

                            // A second tb_def lookup finds the column of the level table that
                            // mirrors this property. "NULL" is the text that the helper returns
                            // when no row matches.
                            string fieldName = GetFieldNameByCadPropertyFromTB_DEF(conn, tableName, field, gInfoCADObject.cadObject);
                            if (fieldName != "NULL")
                            {
                                bool isNumeric = field.feldart == "INTEGER" || field.feldart == "DOUBLE";
                                // The column name comes from tb_def and is put straight into the
                                // SQL. The WHERE clause matches on gid_handle, so every row in
                                // this table with the same handle gets the value, not only the row
                                // inserted above.
                                string query3 = "UPDATE " + tableName + " SET " + fieldName + " = ? where " +
                                "(gid_handle = ?)";
                                OleDbCommand myCommand3 = new OleDbCommand(query3, conn);
                                if (isNumeric)
                                {
                                    // INTEGER and DOUBLE values are parsed with the invariant
                                    // culture, so "2.5" becomes 2.5. A comma value such as "2,5"
                                    // or an empty string throws here, which ends the whole method
                                    // through the outer catch with -1.
                                    double numericValue = Double.Parse(ToDbText(field.value).Trim(), NumberStyles.Float, CultureInfo.InvariantCulture);
                                    myCommand3.Parameters.AddWithValue("?", numericValue);
                                }
                                else
                                {
                                    myCommand3.Parameters.AddWithValue("?", ToDbText(field.value));
                                }
                                myCommand3.Parameters.AddWithValue("?", ToDbText(gInfoCADObject.cadHandle));
                                myCommand3.ExecuteNonQuery();
                            }
                        }
                    }
                }
                return result;
            }
            catch (Exception e)
            {
                RevitTCPServerPlugin.Log("Error when writing to database, object ID: " + gInfoCADObject.cadHandle
                    + ", " + gInfoCADObject.objectName, e);
                return -1;
            }
        }

        /// <summary>
        /// Turns null into "" and any other object into its ToString text, so every text parameter
        /// sent to the database is a non-null string.
        /// </summary>
        private static string ToDbText(object value)
        {
            if (value == null)
            {
                return "";
            }
            return value.ToString();
        }

        /// <summary>
        /// Returns the "feld" value of the first tb_def row that matches the table, CAD property
        /// and CAD object. The text "NULL" means no row was found. If a row's value cannot be cast
        /// to string (for example a database null), the error is logged and the next row is tried.
        /// </summary>
        private string GetFieldNameByCadPropertyFromTB_DEF(OleDbConnection conn, string tableName, GInfoFeld field, string cadObject)
        {
            string query = "select feld from tb_def where (thema = ? and cad_property = ? and cad_object = ?)";
            OleDbDataReader oleDbDataReader = null;
            OleDbCommand myCommander = new OleDbCommand(query, conn);
            myCommander.Parameters.AddWithValue("?", ToDbText(tableName));
            myCommander.Parameters.AddWithValue("?", ToDbText(field.cadProperty));
            myCommander.Parameters.AddWithValue("?", ToDbText(cadObject));
            oleDbDataReader = myCommander.ExecuteReader();
            string result = "NULL";

            while (oleDbDataReader.Read())
            {
                try
                {
                    result = (string)oleDbDataReader["feld"];
                }
                catch (System.Exception e)
                {
                    RevitTCPServerPlugin.Log("Error", e);
                    continue;
                }
                break;
            }
            oleDbDataReader.Close();
            return result;
        }

        /// <summary>
        /// Keeps a per-table counter in id_info. The counter is read, then written back increased
        /// by one, or created as 1 when no row exists, and the same select is run again to return
        /// the stored value. A stored 41 becomes 42 and 42 is returned. A first call for a table
        /// returns 1. On any error, -1 is returned.
        /// </summary>
        private int GetNewID(string tableName, OleDbConnection conn)
        {
            int idValue = -1;
            int resultID = -1;

            try
            {
                string query = "select ID from id_info where (tb_name = ?)";
                OleDbDataReader oleDbDataReader = null;
                OleDbCommand myCommander = new OleDbCommand(query, conn);
                myCommander.Parameters.AddWithValue("?", ToDbText(tableName));
                oleDbDataReader = myCommander.ExecuteReader();
                while (oleDbDataReader.Read())
                {
                    try
                    {
                        // The loop stops at the first row whose ID can be read as int. A row that
                        // fails the cast is logged and skipped.
                        idValue = (int)oleDbDataReader["ID"];
                        break;
                    }
                    catch (System.Exception e)
                    {
                        RevitTCPServerPlugin.Log("Error", e);
                    }
                }
                oleDbDataReader.Close();
                // A stored counter below 0 is handled like a missing one, and a new id_info row
                // starting at 1 is inserted.
                if (idValue > -1)
                {
                    string query2 = "UPDATE id_info SET ID =" + (idValue + 1) + " where " +
                    "(tb_name = ?)";
                    OleDbCommand myCommand = new OleDbCommand(query2, conn);
                    myCommand.Parameters.AddWithValue("?", ToDbText(tableName));
                    myCommand.ExecuteNonQuery();
                }
                else
                {
                    string query2 = "INSERT INTO id_info ( " + " tb_name, id " + " ) VALUES ( " + "?, 1" + " )";
                    OleDbCommand myCommand = new OleDbCommand(query2, conn);
                    myCommand.Parameters.AddWithValue("?", ToDbText(tableName));
                    myCommand.ExecuteNonQuery();
                }
                //slect new
                oleDbDataReader = myCommander.ExecuteReader();
                while (oleDbDataReader.Read())
                {
                    try
                    {
                        resultID = (int)oleDbDataReader["ID"];
                        break;
                    }
                    catch (System.Exception e)
                    {
                        RevitTCPServerPlugin.Log("Error", e);
                    }
                }
                oleDbDataReader.Close();

            }
            catch (System.Exception e)
            {
                RevitTCPServerPlugin.Log("Error", e);
            }

            return resultID;
        }

        /// <summary>
        /// Finds the gid_handle that sys_cad_links recorded for a gid in a given table. The result
        /// is "" when nothing matches, and also for the exact table name "tb_0", where no query is
        /// run.
        /// </summary>
        private string getGIDHandleFromSyscadlinks(OleDbConnection conn, string tabName, string gid)
        {
            string result = "";
            if (tabName == "tb_0")
                return "";

            string query = "select gid_handle from sys_cad_links where (gid = ? AND tbname = ?)";
            OleDbDataReader oleDbDataReader = null;
            OleDbCommand myCommander = new OleDbCommand(query, conn);
            myCommander.Parameters.AddWithValue("?", ToDbText(gid));
            myCommander.Parameters.AddWithValue("?", ToDbText(tabName));
            oleDbDataReader = myCommander.ExecuteReader();
            while (oleDbDataReader.Read())
            {
                try
                {
                    // Only the first readable row counts. A row that fails the cast is logged and
                    // the next one is tried.
                    result = (string)oleDbDataReader["GID_HANDLE"];
                }
                catch (System.Exception e)
                {
                    RevitTCPServerPlugin.Log("Error", e);
                    continue;
                }
                break;
            }
            oleDbDataReader.Close();
            return result;
        }

        /// <summary>
        /// Looks up a row's gid in the named table by its gi_aks key, returning "" when no row
        /// matches or for "tb_0". The table name is placed straight into the SQL text.
        /// </summary>
        private string getGIDByGIAKS(OleDbConnection conn, string tabName, string giaks)
        {

            string result = "";
            if (tabName == "tb_0")
                return "";

            string query = "select gid from " + tabName + " where (gi_aks = ?)";
            OleDbDataReader oleDbDataReader = null;
            OleDbCommand myCommander = new OleDbCommand(query, conn);
            myCommander.Parameters.AddWithValue("?", ToDbText(giaks));
            oleDbDataReader = myCommander.ExecuteReader();
            while (oleDbDataReader.Read())
            {
                try
                {
                    result = (string)oleDbDataReader["GID"];
                }
                catch (System.Exception e)
                {
                    RevitTCPServerPlugin.Log("Error", e);
                    continue;
                }
                break;
            }
            oleDbDataReader.Close();
            return result;
        }
        
        /// <summary>
        /// Same lookup as getGIDByGIAKS, but it returns gid_handle, again "" when no row matches or
        /// for "tb_0".
        /// </summary>
        private string getGIDHandleByGIAKS(OleDbConnection conn, string tabName, string giaks)
        {
            string result = "";
            if (tabName == "tb_0")
                return "";

            string query = "select gid_handle from " + tabName + " where (gi_aks = ?)";
            OleDbDataReader oleDbDataReader = null;
            OleDbCommand myCommander = new OleDbCommand(query, conn);
            myCommander.Parameters.AddWithValue("?", ToDbText(giaks));
            oleDbDataReader = myCommander.ExecuteReader();
            while (oleDbDataReader.Read())
            {
                try
                {
                    result = (string)oleDbDataReader["GID_HANDLE"];
                }
                catch (System.Exception e)
                {
                    RevitTCPServerPlugin.Log("Error", e);
                    continue;
                }
                break;
            }
            oleDbDataReader.Close();
            return result;
        }

        /// <summary>
        /// Reads the gi_aks key of the row with the given fid, which lets a child key be built from
        /// its parent. The int fid is written into the SQL text, and the result is "" when no row
        /// matches or for "tb_0".
        /// </summary>
        private string getGIAKSFromParent(OleDbConnection conn, string tabName, int fid)
        {
            string result = "";
            if (tabName == "tb_0")
              return "";

            string query = "select gi_aks from " + tabName + " where (fid = " + fid + ")";
            OleDbDataReader oleDbDataReader = null;
            OleDbCommand myCommander = new OleDbCommand(query, conn);
            oleDbDataReader = myCommander.ExecuteReader();
            while (oleDbDataReader.Read())
            {
                try
                {
                    result = (string)oleDbDataReader["GI_AKS"];
                }
                catch (System.Exception e)
                {
                    RevitTCPServerPlugin.Log("Error", e);
                    continue;
                }
                break;
            }
            oleDbDataReader.Close();
            return result;
        }

        //===============================================
        //  FOR GENERATING GINFO TABLE
        //===============================================

        public List<Element> GetCommonElements_old(UIApplication app, Document document, int levelIDValue, string userParamName, int designOptionId, int phaseId)
        {
            // Reads filters of the form "Name(Cat)" as parameter name "Name" and category
            // "OST_Cat". Strings without "(" or with an empty name return an empty list.
            List<Element> foundElements = new List<Element>();

            string paramName = "";
            string builtinVal = "";

            if (userParamName != "")
            {
                int indexOpen = userParamName.IndexOf("(");
                int indexClose = userParamName.IndexOf(")");
                if (indexOpen > -1)
                {
                    paramName = userParamName.Substring(0, indexOpen);
                    if (indexClose > -1)
                    {
                        // The length indexClose - 1 - indexOpen takes only the text between the
                        // brackets. For "Door(Doors)", open is at 4 and close is at 10, which
                        // gives "Doors".
                        builtinVal = "OST_" + userParamName.Substring(indexOpen + 1, indexClose - 1 - indexOpen);
                    }
                }
            }


            if (paramName != "" && builtinVal.StartsWith("OST_"))
            {
                List<Element> e = RevitTCPServerPlugin.GetElements(app, document, builtinVal, paramName, levelIDValue, designOptionId, phaseId);
                foundElements.AddRange(e);
            }

            return foundElements;
        }
        
        /// <summary>
        /// True only when the string starts with "[" and its last "]" is the final character, as in
        /// "[Mark==A1]". An empty string or "Mark[x]" gives false.
        /// </summary>
        public bool isParameterCondition(string userParam)
        {
            int indexOpen = userParam.IndexOf("[");
            int indexClose = userParam.LastIndexOf("]");
            if (indexOpen == 0 && indexClose == userParam.Length
                - 1)
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Returns a new empty list whatever the document and rule are.
        /// </summary>
        public List<Element> GetAllElementsHavingThisParameter(UIApplication app, Document document, string rule)
        {
            List<Element> filteredElements = new List<Element>();
            return filteredElements; 
        }

        /// <summary>
        /// Returns a new empty list, and the list passed by reference is left as it is.
        /// </summary>
        public List<Element> GetAllElementsMatchingThisRule(ref List<Element> filteredElements, string rule)
        {
            List<Element> out_Elems = new List<Element>();
            return out_Elems;
        }
        
        /// <summary>
        /// Evaluates a bracketed rule "[name]" or "[name&lt;op&gt;value]" against the
        /// FamilyInstance elements from GetAllModelElements. Kept elements must have the parameter
        /// on the instance or its type, must pass the value test if there is one, must not be
        /// nested in another family instance, and must match the level, design option and phase
        /// filters.
        /// </summary>
        public List<Element> GetElementsByRule(UIApplication app, Document document, int levelIDValue, string userParamName, int designOptionId, int phaseId)
        {
            // Yes/No values are checked by membership in these word lists after lowercasing, so
            // "Ja", "TRUE" and "1" all mean true. The operator is ignored for Yes/No parameters.
            List<string> listFalse = new List<string>() {"no", "false", "nein", "falsch", "0"};
            List<string> listTrue = new List<string>() {"yes", "true", "ja", "wahr", "1"};
            List<string> operators = new List<string>() {"==", "!=", "<<", "<=", ">>", ">=", "(BEGINSWITH)", "(ENDSWITH)", "(CONTAINS)", "(DOESNOTCONTAIN)",
             "(REGEX)"};
            List<Element> foundElements = new List<Element>();
            List<Element> filteredElements = GetAllModelElements(document);
            Autodesk.Revit.DB.Level level = RevitTCPServerPlugin.GetElement(document, new ElementId(levelIDValue)) as Autodesk.Revit.DB.Level;
            Autodesk.Revit.DB.DesignOption designOption = RevitTCPServerPlugin.GetElement(document, new ElementId(designOptionId)) as Autodesk.Revit.DB.DesignOption;
            Autodesk.Revit.DB.Phase phase = RevitTCPServerPlugin.GetElement(document, new ElementId(phaseId)) as Autodesk.Revit.DB.Phase;

            // Removes the leading "[" and trailing "]". This needs a string of at least two
            // characters, which isParameterCondition ensures on the path from GetCommonElements.
            string paramName = userParamName.Substring(1, userParamName.Length - 2);
            bool hasValueCondition = false;
            string checkValue = "";
            int indexOperator = -1;
            int foundIndexOperator = -1;
            // Every operator is searched for, and the last one in list order that appears wins.
            // For "Width<=5", only "<=" is found at index 5, which gives parameter "Width",
            // checkValue "5" and operator "<=". If the text held both "==" and "(CONTAINS)",
            // "(CONTAINS)" would be used.
            for (int i = 0; i < operators.Count; i++)
            {
                int indexOp = paramName.IndexOf(operators[i]);
                if (indexOp > -1)
                {
                    indexOperator = indexOp;
                    foundIndexOperator = i;
                }
            }
            // When no operator is found, the whole inner text is the parameter name, and any
            // element that has the parameter passes the value stage.
            if (indexOperator > -1)
            {
                hasValueCondition = true;
                checkValue = paramName.Substring(indexOperator + operators[foundIndexOperator].Length);
                paramName = paramName.Substring(0, indexOperator);
            }

            try
            {
                foreach (Element e in filteredElements)
                {
                    bool found = false;
                    bool paramNamePresent = false;
                    // An instance parameter takes precedence. The element type is only searched
                    // when the instance has no parameter with that name.
                    Parameter p1 = ExtensionMethods.get_Parameter(e, paramName);
                    if (p1 == null)
                    {
                        ElementType t = RevitTCPServerPlugin.GetElement(document, e.GetTypeId()) as ElementType;
                        if (t != null)
                        {
                            p1 = ExtensionMethods.get_Parameter(t, paramName);
                        }
                    }


                    if (p1 != null)
                    {
                        paramNamePresent = true;
                    }


                    if (paramNamePresent)
                    {
                        if (hasValueCondition)
                        {
                            bool valueExist = true;
                            // A parameter that exists but holds no value never satisfies a value
                            // condition.
                            valueExist = p1.HasValue;
                            if (valueExist)
                            {
                                if (p1.Definition.ParameterType == ParameterType.YesNo)
                                {
                                    // A Yes/No parameter is true when its integer is 1. When the
                                    // value is true, the element is kept only if checkValue is a
                                    // "true" word. When it is false, it is kept only if checkValue
                                    // is a "false" word.
                                    bool bval = p1.AsInteger() == 1;
                                    if (bval)
                                    {
                                        if (listTrue.IndexOf(checkValue.ToLower()) == -1)
                                        {
                                            paramNamePresent = false;
                                        }
                                    }
                                    else
                                    {
                                        if (listFalse.IndexOf(checkValue.ToLower()) != -1)
                                        {
                                            paramNamePresent = true;
                                        }
                                        else paramNamePresent = false;
                                    }
                                }
                                else // other data types
                                {
                                    // Other types start as no match, and the comparison runs
                                    // when the value could be read (the out flag of
                                    // GetParamValueAsString), text and element ids included.
                                    bool isNumber = false;
                                    paramNamePresent = false;
                                    string valueString = GetParamValueAsString(p1, out isNumber);
                                    if (isNumber)
                                    {
                                        // Double and Integer values are turned into numbers with
                                        // GetDouble and GetInt and compared with the numeric
                                        // operators. Text and element ids use the string overload,
                                        // where "<<" and similar operators never match.
                                        switch (p1.StorageType)
                                        {
                                            case StorageType.Double:
                                                // GetDouble("3,5") gives 3.5, so "[Area>>3,5]" keeps
                                                // elements whose value reads as a number above 3.5.
                                                // Text that cannot be parsed counts as 0 on either
                                                // side.
                                                paramNamePresent = IsEqual(GetDouble(valueString), GetDouble(checkValue), operators[foundIndexOperator]);
                                                break;
                                            case StorageType.Integer:
                                                paramNamePresent = IsEqual(GetInt(valueString), GetInt(checkValue), operators[foundIndexOperator]);
                                                break;
                                            case StorageType.String:
                                            case StorageType.ElementId:
                                                paramNamePresent = IsEqual(valueString, checkValue, operators[foundIndexOperator]);
                                                break;
                                            default:
                                                break;
                                        }
                                        // A case-insensitive exact text match counts as a hit
                                        // for every operator except "!=".
                                        if (operators[foundIndexOperator] != "!=" && valueString.ToUpper() == checkValue.ToUpper())
                                        {
                                            paramNamePresent = true;
                                        }
                                    }
                                }
                            }
                            else
                            {
                                paramNamePresent = false;
                            }

                            // Elements failing the value test are skipped before the nesting and
                            // level checks.
                            if (!paramNamePresent) continue;
                        }

                        FamilyInstance fi = e as FamilyInstance;
                        if (fi != null)
                        {
                            // Family instances nested inside another family (those with a
                            // SuperComponent) are left out, so only top-level instances are
                            // returned.
                            if (fi.SuperComponent == null)
                            {
                                found = true;
                            }
                        }
                        else found = true;


                        if (found)
                        {
                            bool levelIDFound = true;
                            // A level id that does not resolve to a Level disables the level
                            // filter, and every level passes.
                            if (level != null)
                            {
                                levelIDFound = RevitTCPServerPlugin.GetLevelIDValue(e) == level.Id.IntegerValue;
                            }
                            bool designOptionIDFound = true;
                            // A resolved design option must match exactly. An id of -1 requires
                            // the element's design option value to equal -1. Any other id that
                            // does not resolve leaves design options unfiltered.
                            if (designOption != null)
                            {

                                designOptionIDFound = RevitTCPServerPlugin.GetDesignOptionIDValue(e) == designOption.Id.IntegerValue;
                            }
                            else if (designOptionId == -1)
                            {

                                designOptionIDFound = RevitTCPServerPlugin.GetDesignOptionIDValue(e) == designOptionId;
                            }

                            bool phaseIDFound = true;
                            // As with level, the phase filter applies only when phaseId resolves
                            // to a Phase.
                            if (phase != null)
                            {
                                phaseIDFound = RevitTCPServerPlugin.GetPhaseIDValue(e) == phase.Id.IntegerValue;
                            }

                            if (levelIDFound && designOptionIDFound && phaseIDFound)
                            {
                                foundElements.Add(e);
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                // An exception stops the scan, and the elements collected up to that point are
                // still returned.
                RevitTCPServerPlugin.Log("Error", e);
            }

            return foundElements;

        }

        /// <summary>
        /// Commas become dots before parsing with en-US rules, so "3,5" gives 3.5. Text that does
        /// not parse gives 0.0, for example "1,234.5", which becomes "1.234.5".
        /// </summary>
        private double GetDouble(string valueString)
        {
            double value = 0.0;
            valueString = valueString.Replace(",", ".");
            if (!Double.TryParse(valueString, System.Globalization.NumberStyles.Any, new CultureInfo("en-US"), out value))
            {
                value = 0.0;
            }
            return value;
        }

        /// <summary>
        /// The int result is returned as a double, so a comparison of two GetInt values calls the
        /// double overload of IsEqual with its tolerance. After the comma-to-dot step, "12,0"
        /// parses as 12 because NumberStyles.Any allows a decimal point with zero fraction, while
        /// "12.5" fails and gives 0.
        /// </summary>
        private double GetInt(string valueString)
        {
            int value = 0;
            valueString = valueString.Replace(",", ".");
            if (!Int32.TryParse(valueString, System.Globalization.NumberStyles.Any, new CultureInfo("en-US"), out value))
            {
                value = 0;
            }
            return value;
        }

        /// <summary>
        /// Equality and inequality use isAlmostEqual with a tolerance of 0.001. The ordering
        /// operators compare exactly. Any other operator, such as "(CONTAINS)", returns false.
        /// </summary>
        private bool IsEqual(double val1, double val2, string operatorSign)
        {
            bool val = false;
            double epsilon = 0.001;
            switch (operatorSign)
            {
                case "==":
                    val = RevitTCPServerPlugin.isAlmostEqual(val1, val2, epsilon);
                    break;
                case "!=":
                   val = !RevitTCPServerPlugin.isAlmostEqual(val1, val2, epsilon);
                    break;
                case "<<":
                    val = val1 < val2;
                    break;
                case "<=":
                    val = val1 <= val2;
                    break;
                case ">>":
                    val = val1 > val2;
                    break;
                case ">=":
                    val = val1 >= val2;
                    break;
                default:
                    break;
            }
            return val;
        }

        /// <summary>
        /// Integer comparison for the six numeric operators. Text operators return false.
        /// </summary>
        private bool IsEqual(int val1, int val2, string operatorSign)
        {
            bool val = false;
            switch (operatorSign)
            {
                case "==":
                    val = val1 == val2;
                    break;
                case "!=":
                    val = val1 != val2;
                    break;
                case "<<":
                    val = val1 < val2;
                    break;
                case "<=":
                    val = val1 <= val2;
                    break;
                case ">>":
                    val = val1 > val2;
                    break;
                case ">=":
                    val = val1 >= val2;
                    break;
                default:
                    break;
            }
            return val;
        }

        /// <summary>
        /// Case-insensitive text comparison done by upper-casing both sides. Numeric operators such
        /// as "&lt;&lt;" return false here.
        /// </summary>
        private bool IsEqual(string val1, string val2, string operatorSign)
        {
            bool val = false;
            switch (operatorSign)
            {
                case "==":
                    val = val1.ToUpper() == val2.ToUpper();
                    break;
                case "!=":
                    val = val1.ToUpper() != val2.ToUpper();
                    break;
                case "(BEGINSWITH)":
                    val = val1.ToUpper().StartsWith(val2.ToUpper());
                    break;
                case "(ENDSWITH)":
                    val = val1.ToUpper().EndsWith(val2.ToUpper());
                    break;
                case "(CONTAINS)":
                    val = val1.ToUpper().Contains(val2.ToUpper());
                    break;
                case "(DOESNOTCONTAIN)":
                    val = !val1.ToUpper().Contains(val2.ToUpper());
                    break;
                case "(REGEX)":
                    // An empty pattern never matches. The pattern is matched ignoring case.
                    if (!String.IsNullOrEmpty(val2))
                    {
                        // An invalid pattern makes the Regex constructor throw. The exception ends
                        // the whole rule scan in GetElementsByRule, where it is caught and logged.
                        Regex r = new Regex(val2, RegexOptions.IgnoreCase);
                        Match m = r.Match(val1);
                        if (m != null)
                        {
                            val = m.Success;
                        }
                    }
                    break;
                default:
                    break;
            }
            return val;
        }

        /// <summary>
        /// Collects non-type, view-independent FamilyInstance elements that have a category and
        /// return geometry for default Options. Walls, floors and other elements that are not
        /// family instances are not included.
        /// </summary>
        public List<Element> GetAllModelElements(Document doc)
        {
            List<Element> filteredElements = new List<Element>();

            // Filter model categories
            List<BuiltInCategory> categories = new List<BuiltInCategory>() {
            BuiltInCategory.OST_Casework,
            BuiltInCategory.OST_Ceilings,
            BuiltInCategory.OST_CurtainWallMullions,
            BuiltInCategory.OST_CurtainWallPanels,
            BuiltInCategory.OST_CurtainWalls,
            BuiltInCategory.OST_DuctAccessory,
            BuiltInCategory.OST_DuctCurves,
            BuiltInCategory.OST_DuctFitting,
            BuiltInCategory.OST_DuctTerminal,
            BuiltInCategory.OST_DuctTerminal,
            BuiltInCategory.OST_Electrical,
            BuiltInCategory.OST_ElectricalCircuit,
            BuiltInCategory.OST_ElectricalFixtures,
            BuiltInCategory.OST_ElectricalEquipment,
            BuiltInCategory.OST_Doors,
            BuiltInCategory.OST_GenericModel,
            BuiltInCategory.OST_Stairs,
            BuiltInCategory.OST_StairsRailing,
            BuiltInCategory.OST_StairsLandings,
            BuiltInCategory.OST_StairsStringers,
            BuiltInCategory.OST_StairsRuns,
            BuiltInCategory.OST_Floors,
            BuiltInCategory.OST_PipingSystem,
            BuiltInCategory.OST_FabricationHangers,
            BuiltInCategory.OST_PipeAccessory,
            BuiltInCategory.OST_PipeCurves,
            BuiltInCategory.OST_PipeFitting,
            BuiltInCategory.OST_PlumbingFixtures,
            BuiltInCategory.OST_Rooms,
            BuiltInCategory.OST_Furniture,
            BuiltInCategory.OST_Walls,
            BuiltInCategory.OST_Windows            
            };

            // The class filter is what limits the collector to FamilyInstance. The category list
            // above does not take part in the collection.
            ElementFilter categoryFilter = new ElementClassFilter(typeof(FamilyInstance));
            
            // Instantiate Option to specifically set the object as a Model
            // Object. The Model Object is the default element state.
            Options op = new Options();
            FilteredElementCollector collector = new FilteredElementCollector(doc);
            collector = collector.WherePasses(categoryFilter);
        
            // Excluding element type- cause we need only the elements 
            collector = collector.WhereElementIsNotElementType();
        
            // Excluding any element that only appears in specific views
            collector = collector.WhereElementIsViewIndependent();
        
            // Get result and filtered by GeometryObject for display
            ICollection<Element> elementCol = collector.ToElements();
            foreach (Element elem in elementCol)
            {
                // Elements whose get_Geometry returns null for default options are dropped, which
                // keeps only instances with model geometry.
                if (elem.Category != null && elem.get_Geometry(op) != null)
                {
            
                    filteredElements.Add(elem);
                }
            }
            return filteredElements;
        }

        /// <summary>
        /// Resolves a filter string to elements. A bracketed rule goes to GetElementsByRule.
        /// "Class(Category)" or "FamilyInstance(Category|value)" searches by category, then a plain
        /// category name, then a Revit API class name. Anything else is logged and returns an empty
        /// list. Level, design option and phase ids are passed to whichever search runs.
        /// </summary>
        public List<Element> GetCommonElements(UIApplication app, Document document, int levelIDValue, string userParamName, int designOptionId, int phaseId)
        {
            List<Element> foundElements = new List<Element>();
            // The Revit API assembly is located through a known type so that isClassName can test
            // the filter text against its types.
            Assembly revitAPIAsm = Assembly.GetAssembly(typeof(Autodesk.Revit.DB.Architecture.Room));
            
            string modelClassName = "";
            string builtinVal = "";
            string builtinBasedClassName = "";
            
            bool classNameOk = false;
            bool isElementType = false;
            bool isCategoryName = false;
            

            bool isBuiltinBasedClass = false;
            bool isBuiltinBasedClassType = false;
            bool isBuiltinBasedClassOk = false;


            if (userParamName != "")
            {
                if (isParameterCondition(userParamName))
                {
                    return GetElementsByRule(app, document, levelIDValue, userParamName, designOptionId, phaseId);
                }

                // These three tests run on the whole string, while the category and class branches
                // below use modelClassName. The two are the same when the string has no "(".
                isCategoryName = RevitTCPServerPlugin.isCategoryName(userParamName);
                isElementType = RevitTCPServerPlugin.isFamilyInstance(userParamName);
                classNameOk = RevitTCPServerPlugin.isClassName(revitAPIAsm, userParamName);
                int indexOpen = userParamName.IndexOf("(");
                int indexClose = userParamName.IndexOf(")");
                modelClassName = userParamName;
                if(indexOpen > -1)
                {
                    // For "FamilyInstance(Doors|Fire)", "(" is at 14, "|" at 20 and ")" at 25.
                    // That gives class "FamilyInstance", category "Doors" and value "Fire".
                    // Without "|", the whole bracket content is the category name.
                    modelClassName = userParamName.Substring(0, indexOpen);
                    if (indexClose > -1)
                    {
                        string tmp = userParamName.Substring(indexOpen + 1, indexClose - 1 - indexOpen);
                        isBuiltinBasedClass = true;
                        builtinBasedClassName = tmp;
                        isBuiltinBasedClassOk = RevitTCPServerPlugin.isCategoryName(tmp);
                        int indexPipe = userParamName.IndexOf("|");
                        if (indexPipe > -1)
                        {
                            isBuiltinBasedClassType = (modelClassName == "FamilyInstance");
                            tmp = userParamName.Substring(indexOpen + 1, indexPipe - indexOpen - 1);
                            builtinBasedClassName = tmp;
                            isBuiltinBasedClassOk = RevitTCPServerPlugin.isCategoryName(tmp);
                            builtinVal = userParamName.Substring(indexPipe + 1, indexClose - indexPipe - 1);
                            // An empty text after the pipe, as in "FamilyInstance(Doors|)", drops
                            // the per-value search, so the category search is used instead.
                            if(builtinVal == "")
                            {
                                isBuiltinBasedClassType = false;
                            }
                        }

                    }
                }
                
            }

            // The bracket form takes precedence over the category and class tests. It needs both
            // "(" and ")".
            if (isBuiltinBasedClass)
            {
                if (userParamName.StartsWith("FamilyInstance"))
                {
                    if (isBuiltinBasedClassType)
                    {
                        List<Element> e = GetFamilyInstancesByCategoryAndParameter(app, document, levelIDValue, builtinBasedClassName, builtinVal, designOptionId, phaseId);
                        foundElements.AddRange(e);
                    }
                    else if (isBuiltinBasedClassOk)
                    {
                        List<Element> e = RevitTCPServerPlugin.GetElements(app, document, "OST_" + builtinBasedClassName, modelClassName, levelIDValue, designOptionId, phaseId);
                        foundElements.AddRange(e);
                    }
                    else
                    {
                        // When the bracket content is not a known category name, it is wrapped
                        // back into "FamilyInstance(...)" and searched with GetEquipmentElements.
                        // That search runs on the active UI document, not on the document
                        // argument.
                        if (!builtinBasedClassName.StartsWith("FamilyInstance("))
                        {
                            builtinBasedClassName = "FamilyInstance(" + builtinBasedClassName + ")";
                        }
                        foundElements.AddRange(GetEquipmentElements(app.ActiveUIDocument.Document, levelIDValue, builtinBasedClassName, designOptionId, phaseId));
                    }
                }
                else
                {
                    // For other class names, such as "Wall(Walls)", the category gets the "OST_"
                    // prefix and is searched together with the class name.
                    List<Element> e = RevitTCPServerPlugin.GetElements(app, document, "OST_" + builtinBasedClassName, modelClassName, levelIDValue, designOptionId, phaseId);
                    foundElements.AddRange(e);
                }
            }
            else if (isCategoryName)
            {
                // A plain category name is given the "OST_" prefix and converted to a
                // BuiltInCategory before searching, so "Doors" becomes "OST_Doors".
                BuiltInCategory bic = RevitTCPServerPlugin.GetBuiltInCategoryByName("OST_" + modelClassName);
                List<Element> e = RevitTCPServerPlugin.GetElements(app, bic, levelIDValue, designOptionId, phaseId);
                foundElements.AddRange(e);
            }
            else if (classNameOk)
            {
                List<Element> e = RevitTCPServerPlugin.GetElements(app, modelClassName, levelIDValue, designOptionId, phaseId);
                foundElements.AddRange(e);
            }
            else
            {
                RevitTCPServerPlugin.Log("Filter parameter contains neither category nor type: " + userParamName);
            }
            return foundElements;
        }
    }


}
