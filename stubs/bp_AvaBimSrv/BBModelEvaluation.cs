// Stand-in for the model evaluation BBModelEvaluation of the outside BIM server bp_AvaBimSrv (not
// to be had). Plain: it reads no model file. It works on the bp_BimDataServer stand-in's store: a
// model project is made in a folder below ProjectBaseDirectory, and evaluating a model gives the
// project what the store holds for that model's name. A call answers 0 when it succeeds.
namespace bp_AvaBimSrv
{
    using System;
    using System.IO;
    using System.Runtime.InteropServices;
    using bp_BimDataServer;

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

        private static bool Is(string a, string b) => string.Equals(a, b, StringComparison.OrdinalIgnoreCase);

        public int IsModelEvaluated(string APjNr, string AModelName)
        {
            SrvProjectData project = SrvStore.FindProject(APjNr);
            return project != null && project.Evaluated && Is(project.Model, AModelName) ? 0 : 1;
        }

        public int Evaluate(string APjNr, string AModelName)
        {
            SrvProjectData project = SrvStore.FindProject(APjNr);
            if (project == null || !SrvStore.Models.TryGetValue(AModelName, out SrvModel model)) return 1;
            project.TopologyList.Clear();
            project.TopologyList.AddRange(model.Topologies);
            project.ProjectInfo.CadInterface = model.CadInterface;
            project.Model = AModelName;
            project.Evaluated = true;
            project.Version++;
            return 0;
        }

        /// <summary>
        /// Makes the project's folder below ProjectBaseDirectory, and the project unless it exists.
        /// </summary>
        public int CreateModelProject(string APjNr)
        {
            if (string.IsNullOrEmpty(ProjectBaseDirectory) || string.IsNullOrEmpty(APjNr)) return 1;
            string folder = Path.Combine(ProjectBaseDirectory, APjNr);
            Directory.CreateDirectory(folder);
            if (SrvStore.FindProject(APjNr) == null) SrvStore.Projects.Add(new SrvProjectData(APjNr, APjNr, folder));
            return 0;
        }

        public int DeleteModelProject(string APjNr)
        {
            return SrvStore.Projects.Remove(SrvStore.FindProject(APjNr)) ? 0 : 1;
        }

        /// <summary>
        /// The project is to be evaluated from another model from now on.
        /// </summary>
        public int ChangeModel(string APjNr, string AOldModelName, string AModelName)
        {
            SrvProjectData project = SrvStore.FindProject(APjNr);
            if (project == null || !Is(project.Model, AOldModelName)) return 1;
            project.Model = AModelName;
            project.Evaluated = false;
            project.TopologyList.Clear();
            project.Version++;
            return 0;
        }
    }
}
