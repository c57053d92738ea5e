// Stand-in for bp_User of the outside runtime component bp_Runtime: the user signed in to the
// suite, held for the whole process.
namespace bp_Runtime
{
    using System.Runtime.InteropServices;

    [ProgId("bp_Runtime.bp_User")]
    public class bp_UserStandIn : bp_User
    {
        private static string userName = "";
        private static int userId;
        private static string userPassword = "";

        public string sUserName
        {
            get => userName;
            set => userName = value ?? "";
        }

        public int lUserId
        {
            get => userId;
            set => userId = value;
        }

        string _bp_User.get_sUserName() => sUserName;

        void _bp_User.set_sUserName(ref string p0)
        {
            sUserName = p0;
        }

        int _bp_User.get_lUserId() => lUserId;

        void _bp_User.set_lUserId(ref int p0)
        {
            lUserId = p0;
        }

        string _bp_User.get_sUserPasswort() => userPassword;

        void _bp_User.set_sUserPasswort(ref string p0)
        {
            userPassword = p0 ?? "";
        }

        public bool SetUser(ref string sUserName, ref int lUserId, ref string sPassw)
        {
            this.sUserName = sUserName;
            this.lUserId = lUserId;
            userPassword = sPassw ?? "";
            return true;
        }
    }
}
