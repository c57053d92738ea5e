// Stand-in for Windows UI Automation (UIAutomationClient, UIAutomationTypes): there is no desktop to
// automate here. An element is a plain node of a tree that the host registers per window handle
// (Register); FindFirst searches that tree, and invoking a pattern raises the element's Invoked event.
using System.Collections.Generic;
using System.Linq;

namespace System.Windows.Automation
{
    public enum TreeScope { Element = 1, Children = 2, Descendants = 4, Subtree = 7 }

    public class AutomationIdentifier
    {
        internal AutomationIdentifier(string name) { ProgrammaticName = name; }
        public string ProgrammaticName { get; }
    }
    public class AutomationProperty : AutomationIdentifier { internal AutomationProperty(string name) : base(name) { } }
    public class AutomationPattern : AutomationIdentifier { internal AutomationPattern(string name) : base(name) { } }

    public class ControlType : AutomationIdentifier
    {
        ControlType(string name, string localized) : base(name) { LocalizedControlType = localized; }
        public string LocalizedControlType { get; }
        public static readonly ControlType Window = new ControlType("ControlType.Window", "window");
        public static readonly ControlType Button = new ControlType("ControlType.Button", "button");
        public static readonly ControlType Pane = new ControlType("ControlType.Pane", "pane");
        public static readonly ControlType Custom = new ControlType("ControlType.Custom", "custom");
    }

    public abstract class Condition
    {
        internal abstract bool Matches(AutomationElement e);
    }
    public class PropertyCondition : Condition
    {
        readonly AutomationProperty property; readonly object value;
        public PropertyCondition(AutomationProperty property, object value) { this.property = property; this.value = value; }
        internal override bool Matches(AutomationElement e) { return Equals(e.GetCurrentPropertyValue(property), value); }
    }
    public class AndCondition : Condition
    {
        readonly Condition[] conditions;
        public AndCondition(params Condition[] conditions) { this.conditions = conditions; }
        internal override bool Matches(AutomationElement e) { return conditions.All(c => c.Matches(e)); }
    }
    public class OrCondition : Condition
    {
        readonly Condition[] conditions;
        public OrCondition(params Condition[] conditions) { this.conditions = conditions; }
        internal override bool Matches(AutomationElement e) { return conditions.Any(c => c.Matches(e)); }
    }

    public enum ToggleState { Off, On, Indeterminate }

    public class InvokePattern
    {
        public static readonly AutomationPattern Pattern = new AutomationPattern("InvokePatternIdentifiers.Pattern");
        readonly AutomationElement element;
        internal InvokePattern(AutomationElement element) { this.element = element; }
        public void Invoke() { element.OnInvoked(); }
    }
    public class TogglePattern
    {
        public static readonly AutomationPattern Pattern = new AutomationPattern("TogglePatternIdentifiers.Pattern");
        readonly AutomationElement element;
        internal TogglePattern(AutomationElement element) { this.element = element; }
        /// <summary>
        /// Toggle here only flips between On and Off, with Indeterminate going to On. In UI
        /// Automation the control decides which states it steps through.
        /// </summary>
        public void Toggle() { element.ToggleState = element.ToggleState == ToggleState.On ? ToggleState.Off : ToggleState.On; element.OnInvoked(); }
        public TogglePatternInformation Current { get { return new TogglePatternInformation(element.ToggleState); } }
        public struct TogglePatternInformation
        {
            internal TogglePatternInformation(ToggleState state) { ToggleState = state; }
            public ToggleState ToggleState { get; }
        }
    }

    public class AutomationElement
    {
        static readonly Dictionary<IntPtr, AutomationElement> windows = new Dictionary<IntPtr, AutomationElement>();
        static readonly AutomationElement root = new AutomationElement("Desktop", ControlType.Pane, "");

        public static readonly AutomationProperty NameProperty = new AutomationProperty("AutomationElementIdentifiers.NameProperty");
        public static readonly AutomationProperty AutomationIdProperty = new AutomationProperty("AutomationElementIdentifiers.AutomationIdProperty");
        public static readonly AutomationProperty ControlTypeProperty = new AutomationProperty("AutomationElementIdentifiers.ControlTypeProperty");
        public static readonly AutomationProperty LocalizedControlTypeProperty = new AutomationProperty("AutomationElementIdentifiers.LocalizedControlTypeProperty");
        public static readonly AutomationProperty IsEnabledProperty = new AutomationProperty("AutomationElementIdentifiers.IsEnabledProperty");

        readonly List<AutomationElement> children = new List<AutomationElement>();
        AutomationElement parent;

        // Host side: a node of the stand-in automation tree.
        public AutomationElement(string name, ControlType controlType, string automationId)
        {
            Name = name; ControlType = controlType; AutomationId = automationId;
        }
        public string Name { get; set; }
        public string AutomationId { get; set; }
        public ControlType ControlType { get; set; }
        public bool IsEnabled { get; set; } = true;
        public Rect BoundingRectangle { get; set; } = new Rect(0, 0, 100, 100);
        public ToggleState ToggleState { get; set; }
        public event EventHandler Invoked;
        public AutomationElement Add(AutomationElement child) { child.parent = this; children.Add(child); return child; }
        public void Remove(AutomationElement child) { children.Remove(child); child.parent = null; }
        // Host side: the element that FromHandle returns for a window handle.
        public static void Register(IntPtr handle, AutomationElement element) { lock (windows) windows[handle] = element; if (element.parent == null) root.Add(element); }

        public static AutomationElement RootElement { get { return root; } }
        public static AutomationElement FromHandle(IntPtr hwnd)
        {
            lock (windows)
            {
                AutomationElement e;
                if (windows.TryGetValue(hwnd, out e)) return e;
            }
            throw new ElementNotAvailableException();
        }

        public AutomationElementInformation Current { get { return new AutomationElementInformation(this); } }
        public object GetCurrentPropertyValue(AutomationProperty property)
        {
            if (property == NameProperty) return Name;
            if (property == AutomationIdProperty) return AutomationId;
            if (property == ControlTypeProperty) return ControlType;
            if (property == LocalizedControlTypeProperty) return ControlType.LocalizedControlType;
            if (property == IsEnabledProperty) return IsEnabled;
            return null;
        }
        public AutomationElement FindFirst(TreeScope scope, Condition condition) { return Find(scope, condition).FirstOrDefault(); }
        public AutomationElementCollection FindAll(TreeScope scope, Condition condition) { return new AutomationElementCollection(Find(scope, condition).ToList()); }
        IEnumerable<AutomationElement> Find(TreeScope scope, Condition condition)
        {
            if ((scope & TreeScope.Element) != 0 && condition.Matches(this)) yield return this;
            foreach (AutomationElement c in children.ToList())
            {
                if ((scope & (TreeScope.Children | TreeScope.Descendants)) != 0 && condition.Matches(c)) yield return c;
                if ((scope & TreeScope.Descendants) != 0)
                    foreach (AutomationElement d in c.Find(TreeScope.Descendants, condition)) yield return d;
            }
        }
        /// <summary>
        /// Every element here gives both InvokePattern and TogglePattern, whatever its ControlType.
        /// In UI Automation, asking for a pattern the element does not support throws
        /// InvalidOperationException.
        /// </summary>
        public object GetCurrentPattern(AutomationPattern pattern)
        {
            if (pattern == InvokePattern.Pattern) return new InvokePattern(this);
            if (pattern == TogglePattern.Pattern) return new TogglePattern(this);
            throw new InvalidOperationException("Pattern not supported.");
        }
        /// <summary>
        /// Here this is always the centre of BoundingRectangle, for example (50, 50) for the
        /// default 0,0,100,100 rectangle. UI Automation throws NoClickablePointException when an
        /// element has no clickable point.
        /// </summary>
        public Point GetClickablePoint()
        {
            return new Point(BoundingRectangle.X + BoundingRectangle.Width / 2, BoundingRectangle.Y + BoundingRectangle.Height / 2);
        }
        /// <summary>
        /// SetFocus does nothing here, unlike UI Automation, where it moves keyboard focus to the
        /// element.
        /// </summary>
        public void SetFocus() { }
        internal void OnInvoked() { EventHandler h = Invoked; if (h != null) h(this, EventArgs.Empty); }

        public struct AutomationElementInformation
        {
            readonly AutomationElement e;
            internal AutomationElementInformation(AutomationElement e) { this.e = e; }
            public string Name { get { return e.Name; } }
            public string AutomationId { get { return e.AutomationId; } }
            public ControlType ControlType { get { return e.ControlType; } }
            public string LocalizedControlType { get { return e.ControlType.LocalizedControlType; } }
            public bool IsEnabled { get { return e.IsEnabled; } }
            public Rect BoundingRectangle { get { return e.BoundingRectangle; } }
        }
    }

    public class AutomationElementCollection : IEnumerable<AutomationElement>
    {
        readonly List<AutomationElement> items;
        internal AutomationElementCollection(List<AutomationElement> items) { this.items = items; }
        public int Count { get { return items.Count; } }
        public AutomationElement this[int i] { get { return items[i]; } }
        public IEnumerator<AutomationElement> GetEnumerator() { return items.GetEnumerator(); }
        Collections.IEnumerator Collections.IEnumerable.GetEnumerator() { return items.GetEnumerator(); }
    }

    public class ElementNotAvailableException : InvalidOperationException
    {
        public ElementNotAvailableException() : base("The element is not available.") { }
    }
}
