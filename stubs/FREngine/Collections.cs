// Stand-in for the OCR engine's collection interfaces: every indexing style the callers use
// (default indexer, Element, get_Element, Item) over one list.
using System.Collections.Generic;
using System.Runtime.CompilerServices;

namespace FREngine
{
    /// <summary>
    /// Each collection wraps one list read by index through the indexer, Element, get_Element and
    /// Item; two subclasses also add items.
    /// </summary>
    public class FRCollection<T>
    {
        internal readonly List<T> List = new List<T>();

        public int Count { get { return List.Count; } }

        [IndexerName("Indexed")]
        public T this[int index] { get { return List[index]; } }

        public T Element(int index) { return List[index]; }
        public T get_Element(int index) { return List[index]; }
        public T Item(int index) { return List[index]; }
    }

    public class FRPages : FRCollection<FRPage> { }
    public class LayoutBlocks : FRCollection<Block> { }
    public class Paragraphs : FRCollection<Paragraph> { }
    public class Words : FRCollection<Word> { }
    public class TableCells : FRCollection<TableCell> { }
    public class BaseLanguages : FRCollection<BaseLanguage> { }

    public class LongsCollection : FRCollection<int>
    {
        public void Add(int value) { List.Add(value); }
    }

    public class DictionaryDescriptions : FRCollection<UserDictionaryDescription>
    {
        public void Add(UserDictionaryDescription description) { List.Add(description); }
        public void RemoveAll() { List.Clear(); }
    }
}
