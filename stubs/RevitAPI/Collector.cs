// Stand-in for the Revit API element collector and filters (see Types.cs): they filter the elements
// of the in-memory document.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class FilteredElementCollector : IEnumerable<Element>
    {
        IEnumerable<Element> items;
        /// <summary>
        /// Unlike Revit, whose collector throws when it is iterated or converted before any filter
        /// is applied, this stub yields every element of the document ordered by id.
        /// </summary>
        public FilteredElementCollector(Document document)
        {
            items = document.elements.Values.OrderBy(e => e.Id.IntegerValue).ToList();
        }
        // The elements seen in a view: model elements (on the plan's level for a plan) and those owned by the view.
        public FilteredElementCollector(Document document, ElementId viewId)
        {
            View v = document.GetElement(viewId) as View;
            items = document.elements.Values.OrderBy(e => e.Id.IntegerValue)
                .Where(e => !(e is ElementType) && !(e is View) && (e.OwnerViewId == viewId || (e.OwnerViewId == ElementId.InvalidElementId
                    && (v == null || !(v is ViewPlan) || e.LevelId == ElementId.InvalidElementId || e.LevelId == v.LevelId))))
                .ToList();
        }
        public FilteredElementCollector(Document document, ICollection<ElementId> elementIds)
        {
            // Revit throws for an empty id collection; this stub gives an empty collector instead
            // and silently drops ids with no element.
            items = elementIds.Select(document.GetElement).Where(e => e != null).ToList();
        }
        FilteredElementCollector Where(Func<Element, bool> f) { items = items.Where(f).ToList(); return this; }
        public FilteredElementCollector OfClass(Type type) { return Where(e => type.IsInstanceOfType(e)); }
        public FilteredElementCollector OfCategory(BuiltInCategory category) { return Where(e => e.Category != null && e.Category.Id.IntegerValue == (int)category); }
        public FilteredElementCollector OfCategoryId(ElementId categoryId) { return Where(e => e.Category != null && e.Category.Id == categoryId); }
        public FilteredElementCollector WhereElementIsElementType() { return Where(e => e is ElementType); }
        public FilteredElementCollector WhereElementIsNotElementType() { return Where(e => !(e is ElementType)); }
        public FilteredElementCollector WhereElementIsViewIndependent() { return Where(e => e.OwnerViewId == ElementId.InvalidElementId); }
        public FilteredElementCollector WherePasses(ElementFilter filter) { return Where(filter.PassesFilter); }
        public FilteredElementCollector Excluding(ICollection<ElementId> ids) { return Where(e => !ids.Contains(e.Id)); }
        public FilteredElementCollector UnionWith(FilteredElementCollector other) { items = items.Union(other.items).ToList(); return this; }
        public IList<Element> ToElements() { return items.ToList(); }
        public ICollection<ElementId> ToElementIds() { return items.Select(e => e.Id).ToList(); }
        public Element FirstElement() { return items.FirstOrDefault(); }
        public ElementId FirstElementId() { Element e = items.FirstOrDefault(); return e == null ? ElementId.InvalidElementId : e.Id; }
        public int GetElementCount() { return items.Count(); }
        public IEnumerator<Element> GetEnumerator() { return items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return items.GetEnumerator(); }
    }

    public abstract partial class ElementFilter : IDisposable
    {
        protected bool inverted;
        public bool Inverted { get { return inverted; } }
        public bool PassesFilter(Element element) { return Test(element) != inverted; }
        public bool PassesFilter(Document document, ElementId id) { return PassesFilter(document.GetElement(id)); }
        internal abstract bool Test(Element e);
        /// <summary>
        /// Empty here, so disposing a filter has no effect and it stays usable afterwards.
        /// </summary>
        public void Dispose() { }
    }
    public abstract partial class ElementQuickFilter : ElementFilter { }
    public abstract partial class ElementSlowFilter : ElementFilter { }
    public partial class ElementClassFilter : ElementQuickFilter
    {
        readonly Type type;
        public ElementClassFilter(Type type) { this.type = type; }
        public ElementClassFilter(Type type, bool inverted) { this.type = type; this.inverted = inverted; }
        internal override bool Test(Element e) { return type.IsInstanceOfType(e); }
    }
    public partial class ElementCategoryFilter : ElementQuickFilter
    {
        readonly int category;
        public ElementCategoryFilter(BuiltInCategory category) { this.category = (int)category; }
        public ElementCategoryFilter(BuiltInCategory category, bool inverted) { this.category = (int)category; this.inverted = inverted; }
        public ElementCategoryFilter(ElementId categoryId) { category = categoryId.IntegerValue; }
        internal override bool Test(Element e) { return e.Category != null && e.Category.Id.IntegerValue == category; }
    }
    public partial class ElementMulticategoryFilter : ElementQuickFilter
    {
        readonly List<int> categories;
        public ElementMulticategoryFilter(ICollection<BuiltInCategory> categories) { this.categories = categories.Select(c => (int)c).ToList(); }
        public ElementMulticategoryFilter(ICollection<BuiltInCategory> categories, bool inverted) : this(categories) { this.inverted = inverted; }
        public ElementMulticategoryFilter(ICollection<ElementId> categoryIds) { categories = categoryIds.Select(c => c.IntegerValue).ToList(); }
        internal override bool Test(Element e) { return e.Category != null && categories.Contains(e.Category.Id.IntegerValue); }
    }
    public partial class ElementIsElementTypeFilter : ElementQuickFilter
    {
        public ElementIsElementTypeFilter() { }
        public ElementIsElementTypeFilter(bool inverted) { this.inverted = inverted; }
        internal override bool Test(Element e) { return e is ElementType; }
    }
    public partial class ElementLevelFilter : ElementQuickFilter
    {
        readonly ElementId levelId;
        public ElementLevelFilter(ElementId levelId) { this.levelId = levelId; }
        public ElementLevelFilter(ElementId levelId, bool inverted) { this.levelId = levelId; this.inverted = inverted; }
        internal override bool Test(Element e) { return e.LevelId == levelId; }
    }
    public partial class ElementOwnerViewFilter : ElementQuickFilter
    {
        readonly ElementId viewId;
        public ElementOwnerViewFilter(ElementId viewId) { this.viewId = viewId; }
        internal override bool Test(Element e) { return e.OwnerViewId == viewId; }
    }
    public partial class BoundingBoxIntersectsFilter : ElementQuickFilter
    {
        readonly Outline outline;
        public BoundingBoxIntersectsFilter(Outline outline) { this.outline = outline; }
        public BoundingBoxIntersectsFilter(Outline outline, bool inverted) { this.outline = outline; this.inverted = inverted; }
        internal override bool Test(Element e)
        {
            BoundingBoxXYZ b = e.get_BoundingBox(null);
            // Revit's filter works from the element's model extents with its own tolerance; this
            // stub uses the element's bounding box in no view and a zero tolerance.
            return b != null && outline.Intersects(new Outline(b.Min, b.Max), 0);
        }
    }
    public partial class BoundingBoxIsInsideFilter : ElementQuickFilter
    {
        readonly Outline outline;
        public BoundingBoxIsInsideFilter(Outline outline) { this.outline = outline; }
        internal override bool Test(Element e)
        {
            BoundingBoxXYZ b = e.get_BoundingBox(null);
            return b != null && outline.Contains(b.Min, 0) && outline.Contains(b.Max, 0);
        }
    }
    public partial class LogicalOrFilter : ElementLogicalFilter
    {
        public LogicalOrFilter(ElementFilter a, ElementFilter b) : base(new List<ElementFilter> { a, b }) { }
        public LogicalOrFilter(IList<ElementFilter> filters) : base(filters) { }
        internal override bool Test(Element e) { return filters.Any(f => f.PassesFilter(e)); }
    }
    public partial class LogicalAndFilter : ElementLogicalFilter
    {
        public LogicalAndFilter(ElementFilter a, ElementFilter b) : base(new List<ElementFilter> { a, b }) { }
        public LogicalAndFilter(IList<ElementFilter> filters) : base(filters) { }
        internal override bool Test(Element e) { return filters.All(f => f.PassesFilter(e)); }
    }
    public abstract partial class ElementLogicalFilter : ElementFilter
    {
        protected readonly List<ElementFilter> filters;
        protected ElementLogicalFilter(IList<ElementFilter> filters) { this.filters = filters.ToList(); }
    }
    public partial class ElementParameterFilter : ElementSlowFilter
    {
        readonly List<FilterRule> rules;
        public ElementParameterFilter(FilterRule rule) { rules = new List<FilterRule> { rule }; }
        public ElementParameterFilter(FilterRule rule, bool inverted) : this(rule) { this.inverted = inverted; }
        public ElementParameterFilter(IList<FilterRule> rules) { this.rules = rules.ToList(); }
        internal override bool Test(Element e) { return rules.All(r => r.ElementPasses(e)); }
    }
    public partial class ParameterValueProvider
    {
        readonly ElementId parameter;
        public ParameterValueProvider(ElementId parameter) { this.parameter = parameter; }
        public ElementId Parameter { get { return parameter; } }
        // Built-in parameters that Revit computes rather than stores: the type of an element and the
        // room of a family instance (under the ids that the plug-in filters by).
        internal const int TypeIdParameter = -1002000, RoomIdParameter = -1002061;
        internal Parameter Of(Element e)
        {
            // The stored parameter wins; the computed type and room values below are produced only
            // when the element holds no parameter under that id.
            Parameter stored = e.Parameters.items.FirstOrDefault(p => (int)((InternalDefinition)p.Definition).BuiltInParameter == parameter.IntegerValue);
            if (stored != null) return stored;
            if (parameter.IntegerValue == TypeIdParameter) return new Parameter("Type", StorageType.ElementId, e.GetTypeId(), ParameterType.Invalid, (BuiltInParameter)TypeIdParameter, true);
            if (parameter.IntegerValue == RoomIdParameter && e is FamilyInstance)
            {
                Architecture.Room room = ((FamilyInstance)e).Room;
                return new Parameter("Room", StorageType.ElementId, room == null ? ElementId.InvalidElementId : room.Id, ParameterType.Invalid, (BuiltInParameter)RoomIdParameter, true);
            }
            return null;
        }
    }
    public abstract partial class FilterRule
    {
        internal abstract bool ElementPasses(Element e);
    }
    public abstract partial class FilterNumericRuleEvaluator
    {
        internal abstract bool Evaluate(int comparison);
    }
    public partial class FilterNumericEquals : FilterNumericRuleEvaluator { internal override bool Evaluate(int c) { return c == 0; } }
    public partial class FilterNumericGreater : FilterNumericRuleEvaluator { internal override bool Evaluate(int c) { return c > 0; } }
    public partial class FilterNumericLess : FilterNumericRuleEvaluator { internal override bool Evaluate(int c) { return c < 0; } }
    public partial class FilterElementIdRule : FilterRule
    {
        readonly ParameterValueProvider provider; readonly FilterNumericRuleEvaluator evaluator; readonly ElementId value;
        public FilterElementIdRule(ParameterValueProvider valueProvider, FilterNumericRuleEvaluator evaluator, ElementId ruleValue)
        { provider = valueProvider; this.evaluator = evaluator; value = ruleValue; }
        internal override bool ElementPasses(Element e)
        {
            Parameter p = provider.Of(e);
            return p != null && evaluator.Evaluate(p.AsElementId().IntegerValue.CompareTo(value.IntegerValue));
        }
    }
    public partial class FilterIntegerRule : FilterRule
    {
        readonly ParameterValueProvider provider; readonly FilterNumericRuleEvaluator evaluator; readonly int value;
        public FilterIntegerRule(ParameterValueProvider valueProvider, FilterNumericRuleEvaluator evaluator, int ruleValue)
        { provider = valueProvider; this.evaluator = evaluator; value = ruleValue; }
        internal override bool ElementPasses(Element e)
        {
            Parameter p = provider.Of(e);
            return p != null && evaluator.Evaluate(p.AsInteger().CompareTo(value));
        }
    }
}
