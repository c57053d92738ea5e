// Stand-in for the model evaluation BBModelEvaluation of the outside BIM server bp_AvaBimSrv (not
// to be had). Plain: no model can be evaluated, so every call answers 1 (failed).
namespace bp_AvaBimSrv
{
    using System.Runtime.InteropServices;

    public interface BBModelEvaluation
    {
        string ProjectBaseDirectory { get; set; }
        int IsModelEvaluated(string APjNr, string AModelName);
        int Evaluate(string APjNr, string AModelName);
        int CreateModelProject(string APjNr);
        int DeleteModelProject(string APjNr);
        int ChangeModel(string APjNr, string AOldModelName, string AModelName);
    }

    [ClassInterface(ClassInterfaceType.None)]
    public class BBModelEvaluationClass : BBModelEvaluation
    {
        public string ProjectBaseDirectory { get; set; } = "";
        public int IsModelEvaluated(string APjNr, string AModelName) => 1;
        public int Evaluate(string APjNr, string AModelName) => 1;
        public int CreateModelProject(string APjNr) => 1;
        public int DeleteModelProject(string APjNr) => 1;
        public int ChangeModel(string APjNr, string AOldModelName, string AModelName) => 1;
    }
}
