// Stand-in for Axbp_Projekt, the ActiveX wrapper of the project-data control bp_Projekt of the
// outside component bp_Pro: a plain control that hosts the control (in this suite the stand-in
// that 031 compiles from stubs/bp_Pro, over the project tables), hands the forms' calls on to it
// and raises its events in the wrapper's form. The designers' OcxState is taken and not used.
namespace Axbp_Pro
{
    using System;
    using System.ComponentModel;
    using System.Windows.Forms;
    using bp_Pro;

    public class __bp_Projekt_ProjektSavedEvent
    {
        public int lId;
        public string sProNr;
        public string sProBez;
        public bool bNeu;
        public bool bNrChanged;
        public bool bBezChanged;
        public bool bGroesseChanged;
        public string sD;

        public __bp_Projekt_ProjektSavedEvent(int lId, string sProNr, string sProBez, bool bNeu, bool bNrChanged, bool bBezChanged, bool bGroesseChanged, string sD)
        {
            this.lId = lId;
            this.sProNr = sProNr;
            this.sProBez = sProBez;
            this.bNeu = bNeu;
            this.bNrChanged = bNrChanged;
            this.bBezChanged = bBezChanged;
            this.bGroesseChanged = bGroesseChanged;
            this.sD = sD;
        }
    }

    public delegate void __bp_Projekt_ProjektSavedEventHandler(object sender, __bp_Projekt_ProjektSavedEvent e);

    public class __bp_Projekt_ElementRenamedEvent
    {
        public string sTyp;
        public string sKuerzelAlt;
        public string sKuerzelNeu;

        public __bp_Projekt_ElementRenamedEvent(string sTyp, string sKuerzelAlt, string sKuerzelNeu)
        {
            this.sTyp = sTyp;
            this.sKuerzelAlt = sKuerzelAlt;
            this.sKuerzelNeu = sKuerzelNeu;
        }
    }

    public delegate void __bp_Projekt_ElementRenamedEventHandler(object sender, __bp_Projekt_ElementRenamedEvent e);

    public class Axbp_Projekt : UserControl, ISupportInitialize
    {
        private readonly bp_Projekt ocx = new bp_Projekt();

        public event __bp_Projekt_ProjektSavedEventHandler ProjektSaved;
        public event __bp_Projekt_ElementRenamedEventHandler ElementRenamed;
        public event EventHandler ProjektNrUpdate;

        public Axbp_Projekt()
        {
            var control = (Control)ocx;
            control.Dock = DockStyle.Fill;
            Controls.Add(control);
            // Changes a handler makes to the fields of the event object are not copied back into
            // the ref parameters of ocx's event here. A wrapper made by the ActiveX importer
            // copies each ref field back after raising the event. The same holds for
            // ElementRenamed below.
            ocx.ProjektSaved += (ref int lId, ref string sProNr, ref string sProBez, ref bool bNeu, ref bool bNrChanged, ref bool bBezChanged, ref bool bGroesseChanged, ref string sD) =>
                ProjektSaved?.Invoke(this, new __bp_Projekt_ProjektSavedEvent(lId, sProNr, sProBez, bNeu, bNrChanged, bBezChanged, bGroesseChanged, sD));
            ocx.ElementRenamed += (ref string sTyp, ref string sKuerzelAlt, ref string sKuerzelNeu) =>
                ElementRenamed?.Invoke(this, new __bp_Projekt_ElementRenamedEvent(sTyp, sKuerzelAlt, sKuerzelNeu));
            ocx.ProjektNrUpdate += () => ProjektNrUpdate?.Invoke(this, EventArgs.Empty);
        }

        public AxHost.State OcxState { get; set; }

        public object GetOcx() => ocx;

        public int lProjID => ocx.lProjID;

        public string sProjNum
        {
            get => ocx.get_sProjNum();
            set => ocx.set_sProjNum(ref value);
        }

        public string sProjBez
        {
            get => ocx.sProjBez;
            set => ocx.sProjBez = value;
        }

        public bool bDirty
        {
            get => ocx.bDirty;
            set => ocx.bDirty = value;
        }

        public bool bReadOnly
        {
            get => ocx.bReadOnly;
            set => ocx.bReadOnly = value;
        }

        public bool bHidePreise
        {
            set => ocx.bHidePreise = value;
        }

        public int lNeu() => ocx.lNeu();

        public bool bRead(ref int lProjID, ref string sProjNum) => ocx.bRead(ref lProjID, ref sProjNum);

        public bool bSave() => ocx.bSave();

        public bool bProjekt_delete(ref int lProjektId) => ocx.bProjekt_delete(ref lProjektId);

        public void bSetProNrEnabled(ref bool bTrueOrFalse)
        {
            ocx.bSetProNrEnabled(ref bTrueOrFalse);
        }

        void ISupportInitialize.BeginInit()
        {
        }

        void ISupportInitialize.EndInit()
        {
        }
    }
}
