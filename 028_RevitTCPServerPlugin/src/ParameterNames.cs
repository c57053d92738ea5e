/*
 * Compile-time string constants only, grouped by a shared suffix per parameter: a CONSTANT_NAME
 * key, a German and an English DISPLAY_NAME and an EXCEL_NAME column, plus three data type tags.
 * Because they are const, their values are copied into each assembly that uses them at build time,
 * so changing one needs those users rebuilt. Not every key has all four forms; some stand alone
 * with only a key.
 */
namespace RevitTCPServerPlugin
{
    /// <summary>
    /// The exchange names of the element parameters: the key the client asks for, the German and
    /// English display names, the column name, and the data types.
    /// </summary>
    public static class ParameterNames
    {
        /// <summary>
        /// Tags for the type of a parameter's value; the three values are distinct upper-case
        /// words, so a plain string comparison tells them apart.
        /// </summary>
        public const string DATATYPE_DOUBLE = "DOUBLE";
        public const string DATATYPE_INTEGER = "INTEGER";
        public const string DATATYPE_STRING = "STRING";
        /// <summary>
        /// Column names are upper case and written without umlauts, so "Flächenobjekt" becomes
        /// FLAECHENOBJEKT here and "Höhe" becomes HOEHE below.
        /// </summary>
        public const string CONSTANT_NAME_AREAOBJECT = "AREAOBJECT";
        public const string DISPLAY_NAME_DEUTSCH_AREAOBJECT = "Flächenobjekt";
        public const string DISPLAY_NAME_ENGLISCH_AREAOBJECT = "Area object";
        public const string EXCEL_NAME_AREAOBJECT = "FLAECHENOBJEKT";
        /// <summary>
        /// This key has no display or column names in this class.
        /// </summary>
        public const string CONSTANT_NAME_BBOX_HEIGHT = "BBOX_HEIGHT";
        /// <summary>
        /// The BUIDLING spelling is in the member names only; the key and column values are spelled
        /// BUILDING, so code must use the members as they stand.
        /// </summary>
        public const string CONSTANT_NAME_BUIDLING = "BUILDING";
        public const string DISPLAY_NAME_DEUTSCH_BUIDLING = "Gebäude";
        public const string DISPLAY_NAME_ENGLISCH_BUIDLING = "Building";
        /// <summary>
        /// Some column names are English (BUILDING, LEVEL, ROOM, SUPERCOMPONENTID) while most are
        /// German, so no rule derives a column name from the display name of one language.
        /// </summary>
        public const string EXCEL_NAME_BUIDLING = "BUILDING";
        public const string CONSTANT_NAME_CATEGORY = "CATEGORY";
        public const string DISPLAY_NAME_DEUTSCH_CATEGORY = "Kategorie";
        public const string DISPLAY_NAME_ENGLISCH_CATEGORY = "Category";
        public const string EXCEL_NAME_CATEGORY = "KATEGORIE";
        /// <summary>
        /// COMMENT and WALLCOMMENT below have the same display names and the same column
        /// KOMMENTARE, so a lookup by display or column name alone cannot tell the two keys apart.
        /// </summary>
        public const string CONSTANT_NAME_COMMENT = "COMMENT";
        public const string DISPLAY_NAME_DEUTSCH_COMMENT = "Kommentare";
        public const string DISPLAY_NAME_ENGLISCH_COMMENT = "Comments";
        public const string EXCEL_NAME_COMMENT = "KOMMENTARE";
        public const string CONSTANT_NAME_DESIGN_OPTION = "DESIGN_OPTION";
        public const string DISPLAY_NAME_DEUTSCH_DESIGN_OPTION = "Entwurfsoption";
        public const string DISPLAY_NAME_ENGLISCH_DESIGN_OPTION = "Design option";
        public const string EXCEL_NAME_DESIGN_OPTION = "ENTWURFSOPTION";
        public const string CONSTANT_NAME_FAMILYNAME = "FAMILYNAME";
        public const string DISPLAY_NAME_DEUTSCH_FAMILYNAME = "Familie";
        public const string DISPLAY_NAME_ENGLISCH_FAMILYNAME = "Family";
        public const string EXCEL_NAME_FAMILYNAME = "FAMILIE";
        /// <summary>
        /// A second family key with no display or column names of its own; FAMILIENNAME differs
        /// from FAMILYNAME, so a match on one value does not match the other.
        /// </summary>
        public const string CONSTANT_NAME_FAMILYNAME_DE = "FAMILIENNAME";
        public const string CONSTANT_NAME_HEIGHT = "HEIGHT";
        public const string DISPLAY_NAME_DEUTSCH_HEIGHT = "Höhe";
        public const string DISPLAY_NAME_ENGLISCH_HEIGHT = "Height";
        public const string EXCEL_NAME_HEIGHT = "HOEHE";
        /// <summary>
        /// HOST_ID and HOST_NAME have no display names and share the one column name HOST below.
        /// </summary>
        public const string CONSTANT_NAME_HOST_ID = "HOST_ID";
        public const string CONSTANT_NAME_HOST_NAME = "HOST_NAME";
        public const string EXCEL_NAME_HOST = "HOST";
        public const string CONSTANT_NAME_LEVEL = "LEVEL";
        public const string DISPLAY_NAME_DEUTSCH_LEVEL = "Geschoss";
        public const string DISPLAY_NAME_ENGLISCH_LEVEL = "Level";
        public const string EXCEL_NAME_LEVEL = "LEVEL";
        public const string CONSTANT_NAME_LOWER_LEVEL = "LOWER_LEVEL";
        public const string DISPLAY_NAME_DEUTSCH_LOWER_LEVEL = "Untere Ebene";
        public const string DISPLAY_NAME_ENGLISCH_LOWER_LEVEL = "Lower level";
        public const string EXCEL_NAME_LOWER_LEVEL = "UNTEREEBENE";
        /// <summary>
        /// Like BBOX_HEIGHT, this key has only its constant form.
        /// </summary>
        public const string CONSTANT_NAME_MAIN_MATERIAL_ID = "MAIN_MATERIAL_ID";
        public const string CONSTANT_NAME_NUMBER = "NUMBER";
        public const string DISPLAY_NAME_DEUTSCH_NUMBER = "Nummer";
        public const string DISPLAY_NAME_ENGLISCH_NUMBER = "Number";
        public const string EXCEL_NAME_NUMBER = "NUMMER";
        public const string CONSTANT_NAME_OBJECT_TYPE = "OBJECT_TYPE";
        public const string DISPLAY_NAME_DEUTSCH_OBJECT_TYPE = "Objekttyp";
        public const string DISPLAY_NAME_ENGLISCH_OBJECT_TYPE = "Object type";
        public const string EXCEL_NAME_OBJECT_TYPE = "OBJEKTTYP";
        /// <summary>
        /// Both display names are "Phase", so this value alone cannot show which language was used.
        /// </summary>
        public const string CONSTANT_NAME_PHASE = "PHASE";
        public const string DISPLAY_NAME_DEUTSCH_PHASE = "Phase";
        public const string DISPLAY_NAME_ENGLISCH_PHASE = "Phase";
        public const string EXCEL_NAME_PHASE = "PHASE";
        public const string CONSTANT_NAME_ROOM = "ROOM";
        public const string DISPLAY_NAME_DEUTSCH_ROOM = "Raum";
        public const string DISPLAY_NAME_ENGLISCH_ROOM = "Room";
        public const string EXCEL_NAME_ROOM = "ROOM";
        public const string CONSTANT_NAME_SUPERCOMPONENTID = "SUPERCOMPONENTID";
        public const string DISPLAY_NAME_DEUTSCH_SUPERCOMPONENTID = "Übergeordnete Komponente";
        public const string DISPLAY_NAME_ENGLISCH_SUPERCOMPONENTID = "Super component";
        /// <summary>
        /// The column name equals the key here rather than a German word.
        /// </summary>
        public const string EXCEL_NAME_SUPERCOMPONENTID = "SUPERCOMPONENTID";
        public const string CONSTANT_NAME_TYPENAME = "TYPENAME";
        public const string DISPLAY_NAME_DEUTSCH_TYPENAME = "Typ";
        public const string DISPLAY_NAME_ENGLISCH_TYPENAME = "Type";
        public const string EXCEL_NAME_TYPENAME = "TYP";
        public const string CONSTANT_NAME_UPPER_LEVEL = "UPPER_LEVEL";
        public const string DISPLAY_NAME_DEUTSCH_UPPER_LEVEL = "Obere Ebene";
        public const string DISPLAY_NAME_ENGLISCH_UPPER_LEVEL = "Upper level";
        public const string EXCEL_NAME_UPPER_LEVEL = "OBEREEBENE";
        public const string CONSTANT_NAME_WALLCOMMENT = "WALLCOMMENT";
        public const string DISPLAY_NAME_DEUTSCH_WALLCOMMENT = "Kommentare";
        public const string DISPLAY_NAME_ENGLISCH_WALLCOMMENT = "Comments";
        public const string EXCEL_NAME_WALLCOMMENT = "KOMMENTARE";
        public const string CONSTANT_NAME_WALLNUMBER = "WALLNUMBER";
        public const string DISPLAY_NAME_DEUTSCH_WALLNUMBER = "Wandnummer";
        public const string DISPLAY_NAME_ENGLISCH_WALLNUMBER = "Wall number";
        public const string EXCEL_NAME_WALLNUMBER = "WANDNUMMER";
        /// <summary>
        /// The display names say only "wall type" while the key ends in _ID; this class holds the
        /// names, not how the value is written.
        /// </summary>
        public const string CONSTANT_NAME_WALL_TYPE_ID = "WALL_TYPE_ID";
        public const string DISPLAY_NAME_DEUTSCH_WALL_TYPE_ID = "Wandtyp";
        public const string DISPLAY_NAME_ENGLISCH_WALL_TYPE_ID = "Wall type";
        public const string EXCEL_NAME_WALL_TYPE_ID = "WANDTYP";
        public const string CONSTANT_NAME_WIDTH = "WIDTH";
        public const string DISPLAY_NAME_DEUTSCH_WIDTH = "Breite";
        public const string DISPLAY_NAME_ENGLISCH_WIDTH = "Width";
        public const string EXCEL_NAME_WIDTH = "BREITE";
    }
}
