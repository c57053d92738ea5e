using System.Collections.Generic;
using Autodesk.Revit.DB;

namespace RevitTCPServerPlugin
{
    /// <summary>
    /// A level together with one plan view that shows it.
    /// </summary>
    public class LevelView
    {
        public Level level;
        public ViewPlan viewPlan;

        public LevelView(Level level, ViewPlan viewPlan)
        {
            this.level = level;
            this.viewPlan = viewPlan;
        }
    }

    /// <summary>
    /// The elements of one request that stand on the same level.
    /// </summary>
    public class LevelGroup
    {
        public Level level;
        public List<Element> elementsPerLevel = new List<Element>();

        public LevelGroup(Level level, Element element)
        {
            this.level = level;
            elementsPerLevel.Add(element);
        }

        public bool isOnSameLevel(Element element)
        {
            Level elementLevel = RevitTCPServerPlugin.GetLevel(element);
            return elementLevel != null && elementLevel.Id.IntegerValue == level.Id.IntegerValue;
        }

        /// <summary>
        /// An element in a secondary design option other than the active one is not drawn.
        /// </summary>
        public bool atLeastOneElementHasAnInvisibleDesignOption(int activeDesignOptionId)
        {
            foreach (Element element in elementsPerLevel)
            {
                DesignOption designOption = element.DesignOption;
                if (designOption != null && !designOption.IsPrimary && designOption.Id.IntegerValue != activeDesignOptionId)
                {
                    return true;
                }
            }
            return false;
        }
    }
}
