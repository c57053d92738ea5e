// Stand-in for the licence server of the outside runtime component bp_Runtime: the licence per
// application (AldeTra_Lizenz), the licence and customer data server (bp_LS) and the usage-time
// register (bp_Register). The server cannot be had, and this stand-in always refuses: it grants
// no licence, holds no customer data and ends every application that asks the usage register.
namespace bp_Runtime
{
    using System;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Creating the licence component fails; the queries below answer "no licence" all the same.
    /// </summary>
    [ProgId("bp_Runtime.AldeTra_Lizenz")]
    public class AldeTra_LizenzStandIn : AldeTra_Lizenz
    {
        /// <summary>
        /// The component's error number for "no licence".
        /// </summary>
        private const int NoLicence = -23;

        public AldeTra_LizenzStandIn()
        {
            throw new COMException("licence server refuses");
        }

        public object Application { get; set; }

        public int ErrNumber => NoLicence;

        public string ErrDescription => "licence server refuses";

        public int lErrorNumber => NoLicence;

        public int AnzahlLizenzen(ref int lModul) => 0;

        public bool IstLizenziert(ref int lModul) => false;

        public void Logout(ref int lModul)
        {
        }

        public bool Login(ref int lModul, ref typeLicenseData tLicenseData) => false;

        public int AktiveLizenzen(ref int lModul) => 0;

        public bool AktiveUserLizenz(ref int lModul) => false;

        public bool IsUserRecordExisting(ref int lModul) => false;

        public bool bGetLicenseData(ref typeLicenseData tLicenseData) => false;

        public void FillOldLicense(ref int lModul)
        {
        }

        public bool GetProcesses_TS(ref string sFindProcess) => false;
    }

    /// <summary>
    /// No dongle, no licence database, no customer: every query fails and the customer record
    /// is empty.
    /// </summary>
    [ProgId("bp_Runtime.bp_LS")]
    public class bp_LSStandIn : bp_LS
    {
        private bool errorShowMsg;

        /// <summary>
        /// The refusing server has no errors to report, so the event never fires.
        /// </summary>
        public event __bp_LS_ErrorEventEventHandler ErrorEvent
        {
            add { }
            remove { }
        }

        public typeCorporateData CorporateData_Customer => EmptyRecord();

        private static typeCorporateData EmptyRecord()
        {
            return new typeCorporateData { sName = "", sFirm = "", sAdress = "", sContact = "", sCode = "", sTag = "" };
        }

        public void set_sLicenseDir(ref string p0)
        {
        }

        public string get_sLicenseDir() => "";

        public bool bGetDongle(ref enumSoftwareschutzType eDongleType, ref string sDongleExt) => false;

        public bool bSetDongle(ref enumSoftwareschutzType eDongleType, ref string sDongleExt) => false;

        public bool bCheckDongle(ref enumSoftwareschutzType eDongleType, ref string sDongleExt) => false;

        public bool bDongleCheckOFF(ref string sAccessKey) => false;

        public bool bCheckLicenseDB() => false;

        public bool bGetCorporateData(ref enumCorporate eCorporate, ref typeCorporateData tCorporateData)
        {
            tCorporateData = EmptyRecord();
            return false;
        }

        public bool bSetCorporateData(ref enumCorporate eCorporate, ref typeCorporateData tCorporateData, ref string sPassword) => false;

        public bool bGetAppIDList(ref Array iList) => false;

        public bool bGetLicenseData(ref typeLicenseData tLicenseData) => false;

        public bool bSetLicenseData(ref typeLicenseData tLicenseData, ref string sPassword) => false;

        public bool bTakeUserLicense(ref typeLicenseData tLicenseData) => false;

        public void set_bErrorShowMsg(ref bool p0)
        {
            errorShowMsg = p0;
        }

        public bool get_bErrorShowMsg() => errorShowMsg;

        public bool bSetLicenseDir(ref string sLicenseDir, ref string sPassword) => false;

        public bool bCloseLicenseDB() => false;

        public bool bOpenLicenseDB() => false;

        public int lSumUserLicense() => 0;

        public void ReduceLicense(ref short nLicenseAppID, ref string sCheckSumm)
        {
        }
    }

    /// <summary>
    /// The usage-time register: it records nothing and tells every application to end.
    /// </summary>
    [ProgId("bp_Runtime.bp_Register")]
    public class bp_RegisterStandIn : bp_Register
    {
        public bool EndApplication => true;

        public void TimeRegisterInput()
        {
        }

        public void TimeRegister()
        {
        }

        public bool TimeRegisterSave(ref string sValue) => false;
    }
}
