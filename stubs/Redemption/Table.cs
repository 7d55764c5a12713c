// Stand-in for the Redemption library (Outlook/MAPI COM server), used because that cannot run here.
// Contents and hierarchy tables: columns, multi-key sort, cursor, and restrictions (AND, NOT, CONTENT, PROPERTY).
using System;
using System.Collections.Generic;
using System.Linq;

namespace Redemption
{
   /// <summary>
   /// Only AND, NOT, CONTENT and PROPERTY kinds can be built in this stub; any other kind, such as
   /// RES_OR or RES_EXIST, reaches the default branch at the end of Restriction.Create and throws
   /// NotImplementedException, whereas Redemption builds those kinds too.
   /// </summary>
   public class MAPITable
   {
      readonly Func<IEnumerable<Entry>> source;
      int[] columns = { (int)MAPITags.PR_ENTRYID };
      int[] sortKeys = new int[0];
      bool[] descending = new bool[0];
      List<Entry> rows;
      int cursor;

      public MAPITable() : this(Enumerable.Empty<Entry>) { }

      internal MAPITable(Func<IEnumerable<Entry>> source)
      {
         this.source = source;
         Filter = new TableFilter(this);
      }

      public TableFilter Filter { get; private set; }

      /// <summary>The property tags GetRow returns, in this order (an Int32 array).</summary>
      public object Columns
      {
         set
         {
            columns = ((IEnumerable<int>)value).ToArray();
            cursor = 0;
         }
      }

      /// <summary>Sorts on one tag or an array of tags; Descending is one flag or an array of flags.</summary>
      public void Sort(object Columns, object Descending = null)
      {
         sortKeys = Columns is int ? new[] { (int)Columns } : ((IEnumerable<int>)Columns).ToArray();
         descending = Descending is bool ? new[] { (bool)Descending } : (Descending as bool[] ?? new bool[0]);
         Invalidate();
      }

      public void goToFirst() { Invalidate(); }

      /// <summary>The next row as object[] in column order, or null after the last row.</summary>
      public object GetRow()
      {
         var list = Rows;
         if (cursor >= list.Count) return null;
         var entry = list[cursor++];
         return columns.Select(tag => PropValue.Clone(entry.Get(tag)) ?? MapiError.NotFound).ToArray();
      }

      public int RowCount { get { return Rows.Count; } }

      internal List<Entry> Rows
      {
         get
         {
            if (rows == null)
            {
               var active = Filter.Active;
               var list = source().Where(e => active == null || active.Matches(e));
               rows = sortKeys.Length == 0 ? list.ToList() : list.OrderBy(e => e, Comparer<Entry>.Create(CompareRows)).ToList();
            }
            return rows;
         }
      }

      internal void Invalidate()
      {
         rows = null;
         cursor = 0;
      }

      int CompareRows(Entry x, Entry y)
      {
         for (int i = 0; i < sortKeys.Length; i++)
         {
            int c = CompareCells(x.Get(sortKeys[i]), y.Get(sortKeys[i]));
            if (c != 0) return i < descending.Length && descending[i] ? -c : c;
         }
         return 0;
      }

      /// <summary>Missing values first; strings as String.CompareTo; binary as unsigned bytes.</summary>
      static int CompareCells(object a, object b)
      {
         if (a == null || b == null) return (a == null ? 0 : 1) - (b == null ? 0 : 1);
         if (a is object[] && b is object[]) return string.Compare(string.Join("\u0001", (object[])a), string.Join("\u0001", (object[])b));
         if (a is string && b is string) return string.Compare((string)a, (string)b);
         var x = a as byte[];
         var y = b as byte[];
         if (x != null && y != null)
         {
            for (int i = 0; i < Math.Min(x.Length, y.Length); i++)
               if (x[i] != y[i]) return x[i].CompareTo(y[i]);
            return x.Length.CompareTo(y.Length);
         }
         if (a.GetType() == b.GetType() && a is IComparable) return ((IComparable)a).CompareTo(b);
         return string.CompareOrdinal(a.GetType().Name, b.GetType().Name);
      }
   }

   public class TableFilter
   {
      readonly MAPITable table;
      Restriction root;
      internal Restriction Active;

      internal TableFilter(MAPITable table) { this.table = table; }

      /// <summary>Drops the restriction tree; the table is unrestricted.</summary>
      public void Clear()
      {
         root = Active = null;
         table.Invalidate();
      }

      /// <summary>Starts a new restriction tree and returns its root.</summary>
      public object SetKind(RestrictionKind Kind) { return root = Restriction.Create(Kind); }

      /// <summary>Applies the tree built since SetKind.</summary>
      public void Restrict()
      {
         Active = root;
         table.Invalidate();
      }
   }

   public interface IRestrictionAnd { object Add(RestrictionKind Kind); }

   public interface IRestrictionNot { object SetKind(RestrictionKind Kind); }

   public interface IRestrictionProperty
   {
      PropsRelop relop { get; set; }
      int ulPropTag { get; set; }
      object lpProp { get; set; }
   }

   public interface IRestrictionContent
   {
      ContentFuzzyLevel ulFuzzyLevel { get; set; }
      int ulPropTag { get; set; }
      object lpProp { get; set; }
   }

   internal abstract class Restriction
   {
      internal abstract bool Matches(Entry e);

      internal static Restriction Create(RestrictionKind kind)
      {
         switch (kind)
         {
            case RestrictionKind.RES_AND: return new AndRestriction();
            case RestrictionKind.RES_NOT: return new NotRestriction();
            case RestrictionKind.RES_CONTENT: return new ContentRestriction();
            case RestrictionKind.RES_PROPERTY: return new PropertyRestriction();
            default: throw new NotImplementedException("Restriction kind " + kind + " is not supported by the stand-in");
         }
      }
   }

   internal sealed class AndRestriction : Restriction, IRestrictionAnd
   {
      readonly List<Restriction> children = new List<Restriction>();

      public object Add(RestrictionKind Kind)
      {
         var r = Create(Kind);
         children.Add(r);
         return r;
      }

      internal override bool Matches(Entry e) { return children.All(c => c.Matches(e)); }
   }

   internal sealed class NotRestriction : Restriction, IRestrictionNot
   {
      Restriction child;

      public object SetKind(RestrictionKind Kind) { return child = Create(Kind); }

      internal override bool Matches(Entry e) { return child == null || !child.Matches(e); }
   }

   /// <summary>Compares a property with a value; a missing property never matches.</summary>
   internal sealed class PropertyRestriction : Restriction, IRestrictionProperty
   {
      public PropsRelop relop { get; set; }
      public int ulPropTag { get; set; }
      public object lpProp { get; set; }

      internal override bool Matches(Entry e)
      {
         object v = e.Get(ulPropTag);
         int? c = Compare(v, lpProp);
         if (c == null) return false;
         // Only RELOP_GE and RELOP_NE are evaluated in this stub, and every other operator,
         // RELOP_EQ included, gives false, unlike MAPI, which applies each relational operator.
         switch (relop)
         {
            case PropsRelop.RELOP_GE: return c >= 0;
            case PropsRelop.RELOP_NE: return c != 0;
            default: return false;
         }
      }

      /// <summary>Dates by ticks (Kind ignored), strings ignoring case, numbers and flags numerically.</summary>
      static int? Compare(object v, object p)
      {
         if (v == null || p == null) return null;
         if (v is DateTime && p is DateTime) return ((DateTime)v).Ticks.CompareTo(((DateTime)p).Ticks);
         if (v is string && p is string) return string.Compare((string)v, (string)p, StringComparison.OrdinalIgnoreCase);
         if (v is string || p is string || v is DateTime || p is DateTime || v is Array || p is Array) return null;
         return Convert.ToDouble(v).CompareTo(Convert.ToDouble(p));
      }
   }

   /// <summary>Matches a string (or any value of a multi-valued string); a missing property never matches.</summary>
   internal sealed class ContentRestriction : Restriction, IRestrictionContent
   {
      public ContentFuzzyLevel ulFuzzyLevel { get; set; }
      public int ulPropTag { get; set; }
      public object lpProp { get; set; }

      internal override bool Matches(Entry e)
      {
         object v = e.Get(ulPropTag);
         if (v == null || lpProp == null) return false;
         string wanted = lpProp.ToString();
         // The fuzzy level here only chooses case sensitivity, and a match always needs the whole
         // string, whereas MAPI's FL_SUBSTRING and FL_PREFIX levels match part of the string.
         var how = ((int)ulFuzzyLevel & (int)ContentFuzzyLevel.FL_IGNORECASE) != 0 ? StringComparison.OrdinalIgnoreCase : StringComparison.Ordinal;
         var values = v as object[] ?? new[] { v };
         return values.Any(x => string.Equals(Convert.ToString(x), wanted, how));
      }
   }
}
