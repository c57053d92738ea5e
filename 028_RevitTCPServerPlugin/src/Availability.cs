/*
 * Tells Revit an external command is always enabled, whatever the application state or category
 * selection.
 */
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;

namespace RevitTCPServerPlugin
{
    public class Availability : IExternalCommandAvailability
    {

        public bool IsCommandAvailable(UIApplication applicationData, CategorySet selectedCategories)
        {
            // Both arguments are ignored, so the selection never affects the answer.
            return true;
        }

    }

}
