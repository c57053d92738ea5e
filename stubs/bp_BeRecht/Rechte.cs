// Stand-in for the rights classes clsRecht and clsBerechtigung of the outside component
// bp_BeRecht (a VB6 program that is not to be had). They answer from the rights tables that the
// suite keeps in USER.BP3DB (in the LIZENZ_A folder of AldeTra.INI where it exists, else in the
// LIZENZ folder), through the Jet stand-in: module rights (RechtModul, granted to groups in
// LNK_BenutzerGrp_RechtModul) and object rights (LNK_BenutzerGrp_RechtDatei: read, write, owner
// per group, type and key), for the groups of a user (LNK_User_BenutzerGrp). The dialog that
// hands out object rights is plain.
namespace bp_BeRecht
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Runtime.InteropServices;
    using System.Text;
    using OleDbStandIn;

    internal static class UserDatabase
    {
        [DllImport("kernel32", CharSet = CharSet.Ansi)]
        private static extern int GetPrivateProfileString(string section, string key, string defaultValue, StringBuilder value, int size, string fileName);

        private static string Folder(string key)
        {
            var folder = new StringBuilder(1024);
            GetPrivateProfileString("Datei Verzeichnisse", key, "", folder, folder.Capacity, "AldeTra.INI");
            return folder.ToString();
        }

        internal static OleDbConnection Open()
        {
            string folder = Folder("LIZENZ_A");
            if (folder == "" || !Directory.Exists(folder)) folder = Folder("LIZENZ");
            var connection = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Path.Combine(folder, "USER.BP3DB"));
            connection.Open();
            return connection;
        }

        internal static OleDbCommand Command(OleDbConnection connection, string sql, params object[] values)
        {
            var command = new OleDbCommand(sql, connection);
            foreach (object value in values) command.Parameters.AddWithValue("?", value);
            return command;
        }
    }

    /// <summary>
    /// A user's module rights.
    /// </summary>
    [ProgId("bp_BeRecht.clsRecht"), ClassInterface(ClassInterfaceType.AutoDispatch)]
    public class clsRecht
    {
        private const string UserRights = "FROM (LNK_User_BenutzerGrp INNER JOIN LNK_BenutzerGrp_RechtModul ON LNK_User_BenutzerGrp.BenutzerGrpId = LNK_BenutzerGrp_RechtModul.BenutzerGrpId) INNER JOIN RechtModul ON RechtModul.Id = LNK_BenutzerGrp_RechtModul.RechtModulId WHERE LNK_User_BenutzerGrp.UserId = ?";

        public int UserId { get; set; }

        public string Kuerzel { get; set; } = "";

        /// <summary>
        /// Whether one of the user's groups holds the module right Kuerzel.
        /// </summary>
        public bool HatRecht
        {
            get
            {
                using (var connection = UserDatabase.Open())
                {
                    return Convert.ToInt32(UserDatabase.Command(connection, "SELECT COUNT(*) " + UserRights + " AND RechtModul.Kuerzel = ?", UserId, Kuerzel).ExecuteScalar()) > 0;
                }
            }
        }

        /// <summary>
        /// The keys of all the user's module rights, separated by ";".
        /// </summary>
        public string GetRechteKuerzelStrOfUser()
        {
            var keys = new List<string>();
            using (var connection = UserDatabase.Open())
            using (var reader = UserDatabase.Command(connection, "SELECT DISTINCT RechtModul.Kuerzel " + UserRights, UserId).ExecuteReader())
            {
                while (reader.Read()) keys.Add(Convert.ToString(reader[0]));
            }
            return string.Join(";", keys);
        }
    }

    /// <summary>
    /// The object rights (read, write, owner) of a user's groups, or of one group, on the object
    /// Kuerzel of the type Typ.
    /// </summary>
    [ProgId("bp_BeRecht.clsBerechtigung"), ClassInterface(ClassInterfaceType.AutoDispatch)]
    public class clsBerechtigung
    {
        public int UserId { get; set; }

        /// <summary>
        /// When set, UserId names a group.
        /// </summary>
        public bool bUserIdIstGrpId { get; set; }

        public string Typ { get; set; } = "";

        public string Kuerzel { get; set; } = "";

        public void HatBerechtigung(ref bool bLesen, ref bool bSchreiben, ref bool bBesitzer)
        {
            bLesen = bSchreiben = bBesitzer = false;
            string groups = bUserIdIstGrpId ? "BenutzerGrpId = ?" : "BenutzerGrpId IN (SELECT BenutzerGrpId FROM LNK_User_BenutzerGrp WHERE UserId = ?)";
            using (var connection = UserDatabase.Open())
            using (var reader = UserDatabase.Command(connection, "SELECT Lesen, Schreiben, Besitzer FROM LNK_BenutzerGrp_RechtDatei WHERE " + groups + " AND Typ = ? AND Kuerzel = ?", UserId, Typ, Kuerzel).ExecuteReader())
            {
                while (reader.Read())
                {
                    bLesen |= Flag(reader[0]);
                    bSchreiben |= Flag(reader[1]);
                    bBesitzer |= Flag(reader[2]);
                }
            }
        }

        /// <summary>
        /// Sets the rights of the group, or of the user's own group.
        /// </summary>
        public void GibBerechtigung(bool bLesen, bool bSchreiben, bool bBesitzer)
        {
            using (var connection = UserDatabase.Open())
            {
                object group = bUserIdIstGrpId ? UserId : UserDatabase.Command(connection, "SELECT BenutzerGrp.Id FROM BenutzerGrp INNER JOIN LNK_User_BenutzerGrp ON BenutzerGrp.Id = LNK_User_BenutzerGrp.BenutzerGrpId WHERE LNK_User_BenutzerGrp.UserId = ? AND BenutzerGrp.Einzelgruppe = True", UserId).ExecuteScalar();
                if (group == null || group is DBNull) return;
                if (UserDatabase.Command(connection, "UPDATE LNK_BenutzerGrp_RechtDatei SET Lesen = ?, Schreiben = ?, Besitzer = ? WHERE BenutzerGrpId = ? AND Typ = ? AND Kuerzel = ?", bLesen, bSchreiben, bBesitzer, group, Typ, Kuerzel).ExecuteNonQuery() == 0)
                {
                    UserDatabase.Command(connection, "INSERT INTO LNK_BenutzerGrp_RechtDatei (BenutzerGrpId, Typ, Kuerzel, Lesen, Schreiben, Besitzer) VALUES (?, ?, ?, ?, ?, ?)", group, Typ, Kuerzel, bLesen, bSchreiben, bBesitzer).ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// The dialog that hands out the object's rights to groups; plain.
        /// </summary>
        public void ShowBerechtVergabe(bool bModal = true)
        {
        }

        private static bool Flag(object value) => !(value is DBNull) && Convert.ToInt64(value) != 0;
    }
}
