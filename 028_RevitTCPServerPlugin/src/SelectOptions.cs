/*
 * Carries the settings for an object selection request: object, layer and parameter filters, a
 * prompt, whether only one object may be picked and whether an active command is interrupted. The
 * single-filter constructor wraps its filter in a one-element array and leaves the layer and
 * parameter filters null.
 */
namespace RevitTCPServerPlugin
{
    public class SelectOptions
    {
        public SelectOptions(string singleObjectFilter, string prompt = null, bool singleOnly = true,
      bool breakActiveCommand = true)
        {
            ObjectFilter = new[] { singleObjectFilter };
            Prompt = prompt;
            SingleOnly = singleOnly;
            BreakActiveCommand = breakActiveCommand;
        }

        public SelectOptions(string[] objectFilter, string[] layerFilter = null, string[] parameterFilter = null,
          string prompt = null, bool singleOnly = true, bool breakActiveCommand = true)
        {
            ObjectFilter = objectFilter;
            LayerFilter = layerFilter;
            ParameterFilter = parameterFilter;
            Prompt = prompt;
            SingleOnly = singleOnly;
            BreakActiveCommand = breakActiveCommand;
        }

        public bool BreakActiveCommand { get; set; }

        public string[] LayerFilter { get; set; }

        public string[] ObjectFilter { get; set; }

        public string[] ParameterFilter { get; set; }

        public string Prompt { get; set; }

        public bool SingleOnly { get; set; }
    }
}
