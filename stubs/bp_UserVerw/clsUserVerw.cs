// Stand-in for the sign-in class clsUserVerw of the outside user management component
// bp_UserVerw (a VB6 program that is not to be had). It shows no dialog and lets the user in:
// ShowLogin answers that the user signed in, VerifyUser that the sign-in succeeded, for the user
// of this machine's session. Super user and super reader are never granted.
namespace bp_UserVerw
{
    using System;
    using System.Runtime.InteropServices;

    [ProgId("bp_UserVerw.clsUserVerw"), ClassInterface(ClassInterfaceType.AutoDispatch)]
    public class clsUserVerw
    {
        /// <summary>
        /// VerifyUser's answer for a successful sign-in (1 user not found, 2 wrong password,
        /// 3 integrity violated).
        /// </summary>
        public const int VerifyUser_Successfull = 4;

        public string UserName { get; set; } = "";

        public int UserId { get; set; }

        public bool IsSuperUser => false;

        public bool IsSuperReader => false;

        public bool ShowLogin(string sCaption = "")
        {
            UserName = Environment.UserName;
            UserId = 1;
            return true;
        }

        public int VerifyUser() => VerifyUser_Successfull;
    }
}
