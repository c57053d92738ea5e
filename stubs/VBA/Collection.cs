// Stand-in for the Collection of the VBA type library (a 1-based list of values, each with an
// optional key), as the outside components hand it to their callers. It hands on to Visual
// Basic's own Collection, which keeps the same rules.
namespace VBA
{
    using System.Collections;
    using System.Reflection;
    using System.Runtime.InteropServices;

    [DefaultMember("Item")]
    public interface Collection : IEnumerable
    {
        object Item(ref object Index);
        void Add(ref object Item, [Optional] ref object Key, [Optional] ref object Before, [Optional] ref object After);
        int Count();
    }

    [ClassInterface(ClassInterfaceType.None)]
    public class CollectionClass : Collection
    {
        private readonly Microsoft.VisualBasic.Collection items = new Microsoft.VisualBasic.Collection();

        public object Item(ref object Index) => items[Index];

        public void Add(ref object Item, [Optional] ref object Key, [Optional] ref object Before, [Optional] ref object After)
        {
            items.Add(Item, Key is string key ? key : null, Before is Missing ? null : Before, After is Missing ? null : After);
        }

        public int Count() => items.Count;

        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }
}
