// Stand-in for the Redemption library (Outlook/MAPI COM server), used because that cannot run here.
// A "PST file" is an XML file holding one store: its folder tree and its messages as property bags.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Xml;
using System.Xml.Linq;

namespace Redemption
{
   /// <summary>A folder or a message of a store, addressed by its node ID (NID).</summary>
   internal abstract class Entry
   {
      internal StoreData Store;
      internal int Nid;
      internal FolderData Parent;

      internal byte[] EntryIdBytes { get { return Store.IdBytes(Nid); } }

      /// <summary>The value of a property, or null when the entry lacks it.</summary>
      internal abstract object Get(int tag);
   }

   internal sealed class FolderData : Entry
   {
      internal string Name, ContainerClass = "IPF.Note", MessageClassOverride;
      internal bool Hidden;
      internal int DefaultKind;
      internal readonly List<FolderData> Children = new List<FolderData>();
      internal readonly List<MessageData> Messages = new List<MessageData>();

      static readonly string[][] ClassMap =
      {
         new[] { "IPF.Appointment", "IPM.Appointment" }, new[] { "IPF.Contact", "IPM.Contact" },
         new[] { "IPF.Task", "IPM.Task" }, new[] { "IPF.Journal", "IPM.Activity" },
         new[] { "IPF.StickyNote", "IPM.StickyNote" }, new[] { "IPF.Note", "IPM.Note" }
      };
      static readonly string[] ItemTypes = { "IPM.Note", "IPM.Appointment", "IPM.Contact", "IPM.Task", "IPM.Activity", "IPM.StickyNote", "IPM.Post" };

      internal string DefaultMessageClass
      {
         get
         {
            if (!string.IsNullOrEmpty(MessageClassOverride)) return MessageClassOverride;
            foreach (var pair in ClassMap)
               if (string.Equals(ContainerClass, pair[0], StringComparison.OrdinalIgnoreCase)
                   || (ContainerClass ?? "").StartsWith(pair[0] + ".", StringComparison.OrdinalIgnoreCase))
                  return pair[1];
            return "IPM.Note";
         }
      }

      internal int DefaultItemType
      {
         get { return Math.Max(0, Array.FindIndex(ItemTypes, t => t.Equals(DefaultMessageClass, StringComparison.OrdinalIgnoreCase))); }
      }

      internal override object Get(int tag)
      {
         switch (P.Id(tag))
         {
            case P.EntryId: return EntryIdBytes;
            case P.ObjectType: return 3;
            case P.DisplayName: return Name;
            case P.ContainerClass: return ContainerClass;
            case P.AttrHidden: return Hidden ? (object)true : null;
            // Only these folder properties are answered, and any other tag gives null, so
            // HrGetOneProp throws MAPI_E_NOT_FOUND for it. A folder under Redemption also reports
            // properties such as PR_CONTENT_COUNT and PR_SUBFOLDERS.
            default: return null;
         }
      }
   }

   internal sealed class MessageData : Entry
   {
      internal bool Associated;
      internal Dictionary<int, object> Props = new Dictionary<int, object>();
      internal List<Dictionary<int, object>> Recipients = new List<Dictionary<int, object>>();

      internal override object Get(int tag) { return Read(Store, Nid, Props, tag); }

      /// <summary>A property of a message's bag, with the computed ID and object type.</summary>
      internal static object Read(StoreData store, int nid, Dictionary<int, object> props, int tag)
      {
         int id = P.Id(tag);
         if (id == P.EntryId) return store.IdBytes(nid);
         if (id == P.ObjectType) return 5;
         object value;
         // Apart from the EntryID and the object type, nothing is computed here: a property
         // missing from the bag gives null. A real message store also computes properties such as
         // PR_MESSAGE_SIZE and PR_PARENT_ENTRYID.
         return props.TryGetValue(id, out value) ? value : null;
      }
   }

   /// <summary>Property values: the .NET types that stand for MAPI types, and their XML text.</summary>
   internal static class PropValue
   {
      const string TimeFormat = "yyyy-MM-dd'T'HH:mm:ss.fffffff'Z'";

      /// <summary>Converts a value to the .NET type of a MAPI property type (tag's low 16 bits).</summary>
      internal static object Coerce(int type, object v)
      {
         if (v is Enum) v = Convert.ToInt32(v);
         switch (type)
         {
            case 0x0002: case 0x0003: return Convert.ToInt32(v);
            case 0x000B: return Convert.ToBoolean(v);
            case 0x0005: return Convert.ToDouble(v);
            case 0x0014: return Convert.ToInt64(v);
            case 0x001E: case 0x001F: return Convert.ToString(v);
            case 0x0102: return (byte[])v;
            case 0x0040:
               var d = Convert.ToDateTime(v);
               if (d.Kind == DateTimeKind.Local) d = d.ToUniversalTime();
               return DateTime.SpecifyKind(d, DateTimeKind.Unspecified);
            case 0x101E: case 0x101F:
               if (v is string || !(v is IEnumerable)) return new object[] { Convert.ToString(v) };
               return ((IEnumerable)v).Cast<object>().Select(o => (object)Convert.ToString(o)).ToArray();
            default: return TypeOf(v) != 0 ? v : Convert.ToString(v);
         }
      }

      internal static int TypeOf(object v)
      {
         if (v is int) return 0x0003;
         if (v is bool) return 0x000B;
         if (v is double) return 0x0005;
         if (v is long) return 0x0014;
         if (v is string) return 0x001F;
         if (v is byte[]) return 0x0102;
         if (v is DateTime) return 0x0040;
         if (v is object[]) return 0x101F;
         return 0;
      }

      internal static object Clone(object v)
      {
         var a = v as Array;
         return a != null ? a.Clone() : v;
      }

      internal static object Parse(int type, XElement e)
      {
         string s = e.Value;
         switch (type)
         {
            case 0x000B: return XmlConvert.ToBoolean(s.Trim().ToLowerInvariant());
            case 0x0102: return MapiError.FromHex(s.Trim());
            case 0x0040:
               return DateTime.SpecifyKind(DateTime.Parse(s, CultureInfo.InvariantCulture,
                  DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal), DateTimeKind.Unspecified);
            case 0x101E: case 0x101F: return e.Elements("v").Select(x => (object)x.Value).ToArray();
            case 0x0002: case 0x0003: case 0x0005: case 0x0014:
               return Coerce(type, double.Parse(s, CultureInfo.InvariantCulture));
            default: return s;
         }
      }

      internal static void Write(XmlWriter w, object v)
      {
         if (v is object[]) foreach (object o in (object[])v) w.WriteElementString("v", Convert.ToString(o));
         else if (v is byte[]) w.WriteString(MapiError.Hex((byte[])v));
         else if (v is DateTime) w.WriteString(((DateTime)v).ToString(TimeFormat, CultureInfo.InvariantCulture));
         else if (v is bool) w.WriteString((bool)v ? "true" : "false");
         else if (v is double) w.WriteString(((double)v).ToString("R", CultureInfo.InvariantCulture));
         else w.WriteString(Convert.ToString(v, CultureInfo.InvariantCulture));
      }
   }

   /// <summary>One store loaded from its XML file; every committing call writes the whole file back.</summary>
   internal sealed class StoreData
   {
      internal string Path, Name;
      internal Guid Guid;
      internal int Format = 2, NextNid;
      internal string PasswordHash;
      internal FolderData Root;
      // Named properties: key "{GUID}#lid-hex" or "{GUID}:name"; ID = FirstNamed + index.
      readonly List<string> names = new List<string>();
      readonly Dictionary<string, int> nameIds = new Dictionary<string, int>();

      internal int NamedId(string key)
      {
         int id;
         if (!nameIds.TryGetValue(key, out id))
         {
            id = P.FirstNamed + names.Count;
            names.Add(key);
            nameIds.Add(key, id);
         }
         return id;
      }

      internal string NameOf(int id) { return names[id - P.FirstNamed]; }

      internal static string NameKey(string guid, object lidOrName)
      {
         string g = new Guid(guid).ToString("B").ToUpperInvariant();
         return lidOrName is string ? g + ":" + lidOrName : g + "#" + Convert.ToInt32(lidOrName).ToString("X4");
      }

      /// <summary>Maps a property ID of this store to the same property in another store.</summary>
      internal int MapId(int id, StoreData target)
      {
         return id < P.FirstNamed || target == this ? id : target.NamedId(NameOf(id));
      }

      internal int NewNid() { return NextNid++; }

      internal byte[] IdBytes(int nid)
      {
         var id = new byte[24];
         Array.Copy(Guid.ToByteArray(), 0, id, 4, 16);
         for (int i = 0; i < 4; i++) id[20 + i] = (byte)(nid >> (24 - 8 * i));
         return id;
      }

      /// <summary>The NID an EntryID names in this store, or -1.</summary>
      internal int ParseId(string entryId)
      {
         if (entryId == null || entryId.Length != 48 || !entryId.StartsWith("00000000")) return -1;
         byte[] b;
         try { b = MapiError.FromHex(entryId); } catch (FormatException) { return -1; }
         var g = new byte[16];
         Array.Copy(b, 4, g, 0, 16);
         if (new Guid(g) != Guid) return -1;
         return (b[20] << 24) | (b[21] << 16) | (b[22] << 8) | b[23];
      }

      internal IEnumerable<FolderData> AllFolders()
      {
         var stack = new Stack<FolderData>();
         stack.Push(Root);
         while (stack.Count > 0)
         {
            var f = stack.Pop();
            yield return f;
            foreach (var c in f.Children) stack.Push(c);
         }
      }

      internal static string HashPassword(string password)
      {
         using (var sha = SHA256.Create()) return MapiError.Hex(sha.ComputeHash(Encoding.UTF8.GetBytes(password)));
      }

      /// <summary>Loads the store at path; a missing or empty file becomes a new store.</summary>
      internal static StoreData Open(string path, string displayName, string password, int format)
      {
         var s = new StoreData { Path = System.IO.Path.GetFullPath(path) };
         if (!File.Exists(s.Path) || new FileInfo(s.Path).Length == 0)
         {
            s.Guid = Guid.NewGuid();
            s.Name = string.IsNullOrEmpty(displayName) ? System.IO.Path.GetFileNameWithoutExtension(path) : displayName;
            s.Format = format;
            if (!string.IsNullOrEmpty(password)) s.PasswordHash = HashPassword(password);
            s.Root = new FolderData { Store = s, Nid = 1, Name = "Top of Personal Folders" };
            s.Root.Children.Add(new FolderData { Store = s, Nid = 2, Parent = s.Root, Name = "Deleted Items", DefaultKind = 3 });
            s.NextNid = 3;
            s.Save();
            return s;
         }
         XElement root;
         try { root = XDocument.Load(s.Path).Root; }
         catch (XmlException e) { throw MapiError.Make(MapiError.CorruptData, "MAPI_E_CORRUPT_DATA: " + path + ": " + e.Message); }
         s.PasswordHash = (string)root.Attribute("passwordSha256");
         if (s.PasswordHash != null && !string.Equals(HashPassword(password ?? ""), s.PasswordHash, StringComparison.OrdinalIgnoreCase))
         {
            int context = string.IsNullOrEmpty(password) ? MapiError.NoPassword : MapiError.WrongPassword;
            throw MapiError.Make(MapiError.LogonFailed, "Could not open the PST file " + path
               + ": the password is " + (string.IsNullOrEmpty(password) ? "missing" : "wrong")
               + " (MAPI_E_LOGON_FAILED), ulContext " + context);
         }
         string guid = (string)root.Attribute("guid");
         bool changed = guid == null;
         s.Guid = guid == null ? Guid.NewGuid() : new Guid(guid);
         s.Name = (string)root.Attribute("name") ?? System.IO.Path.GetFileNameWithoutExtension(path);
         s.Format = (int?)root.Attribute("format") ?? 2;
         s.Root = new FolderData { Store = s, Nid = 1, Name = "Top of Personal Folders" };
         s.ReadFolder(root, s.Root);
         var entries = s.AllFolders().SelectMany(f => new Entry[] { f }.Concat(f.Messages)).ToList();
         s.NextNid = Math.Max((int?)root.Attribute("nextNid") ?? 0, entries.Max(e => e.Nid) + 1);
         foreach (var e in entries.Where(e => e.Nid == 0)) { e.Nid = s.NewNid(); changed = true; }
         if (changed) s.Save();   // IDs given to hand-written entries must stay the same on the next run
         return s;
      }

      void ReadFolder(XElement e, FolderData f)
      {
         foreach (var x in e.Elements("folder"))
         {
            var c = new FolderData
            {
               Store = this, Parent = f, Nid = (int?)x.Attribute("nid") ?? 0,
               Name = (string)x.Attribute("name") ?? "", ContainerClass = (string)x.Attribute("class") ?? "IPF.Note",
               MessageClassOverride = (string)x.Attribute("messageClass"),
               Hidden = (bool?)x.Attribute("hidden") ?? false, DefaultKind = (int?)x.Attribute("defaultFolder") ?? 0
            };
            f.Children.Add(c);
            ReadFolder(x, c);
         }
         foreach (var x in e.Elements("message"))
         {
            var m = new MessageData { Store = this, Parent = f, Nid = (int?)x.Attribute("nid") ?? 0, Associated = (bool?)x.Attribute("associated") ?? false };
            ReadProps(x, m.Props);
            foreach (var r in x.Elements("recipient"))
            {
               var bag = new Dictionary<int, object>();
               ReadProps(r, bag);
               m.Recipients.Add(bag);
            }
            f.Messages.Add(m);
         }
      }

      void ReadProps(XElement e, Dictionary<int, object> bag)
      {
         foreach (var p in e.Elements("prop"))
         {
            string tag = (string)p.Attribute("tag");
            int id, type;
            if (tag != null)
            {
               int t = int.Parse(tag, NumberStyles.HexNumber);
               id = P.Id(t);
               type = t & 0xFFFF;
            }
            else
            {
               string lid = (string)p.Attribute("lid");
               id = NamedId(NameKey((string)p.Attribute("guid"),
                  lid != null ? (object)int.Parse(lid, NumberStyles.HexNumber) : (string)p.Attribute("name")));
               type = int.Parse((string)p.Attribute("type"), NumberStyles.HexNumber);
            }
            bag[id] = PropValue.Parse(type, p);
         }
      }

      void WriteFolder(XmlWriter w, FolderData f)
      {
         foreach (var c in f.Children)
         {
            w.WriteStartElement("folder");
            w.WriteAttributeString("nid", c.Nid.ToString());
            w.WriteAttributeString("name", c.Name);
            w.WriteAttributeString("class", c.ContainerClass);
            if (c.MessageClassOverride != null) w.WriteAttributeString("messageClass", c.MessageClassOverride);
            if (c.Hidden) w.WriteAttributeString("hidden", "true");
            if (c.DefaultKind != 0) w.WriteAttributeString("defaultFolder", c.DefaultKind.ToString());
            WriteFolder(w, c);
            w.WriteEndElement();
         }
         foreach (var m in f.Messages)
         {
            w.WriteStartElement("message");
            w.WriteAttributeString("nid", m.Nid.ToString());
            if (m.Associated) w.WriteAttributeString("associated", "true");
            WriteProps(w, m.Props);
            foreach (var r in m.Recipients)
            {
               w.WriteStartElement("recipient");
               WriteProps(w, r);
               w.WriteEndElement();
            }
            w.WriteEndElement();
         }
      }

      void WriteProps(XmlWriter w, Dictionary<int, object> bag)
      {
         foreach (var kv in bag.OrderBy(kv => kv.Key))
         {
            int type = PropValue.TypeOf(kv.Value);
            w.WriteStartElement("prop");
            if (kv.Key < P.FirstNamed)
               w.WriteAttributeString("tag", ((kv.Key << 16) | type).ToString("X8"));
            else
            {
               string key = NameOf(kv.Key);
               w.WriteAttributeString("guid", key.Substring(0, 38));
               w.WriteAttributeString(key[38] == '#' ? "lid" : "name", key.Substring(39));
               w.WriteAttributeString("type", type.ToString("X4"));
            }
            PropValue.Write(w, kv.Value);
            w.WriteEndElement();
         }
      }

      /// <summary>Writes the whole store to a temporary file and puts it in place of the old one.</summary>
      internal void Save()
      {
         string tmp = Path + ".tmp";
         try
         {
            using (var w = XmlWriter.Create(tmp, new XmlWriterSettings { Indent = true }))
            {
               w.WriteStartElement("store");
               w.WriteAttributeString("guid", Guid.ToString("B").ToUpperInvariant());
               w.WriteAttributeString("name", Name);
               w.WriteAttributeString("format", Format.ToString());
               w.WriteAttributeString("nextNid", NextNid.ToString());
               if (PasswordHash != null) w.WriteAttributeString("passwordSha256", PasswordHash);
               WriteFolder(w, Root);
               w.WriteEndElement();
            }
            if (File.Exists(Path)) File.Replace(tmp, Path, null);
            else File.Move(tmp, Path);
         }
         catch (IOException e) when ((e.HResult & 0xFFFF) == 0x70 || (e.HResult & 0xFFFF) == 0x27)
         {
            File.Delete(tmp);   // the old file is intact; free the space the partial copy took
            throw MapiError.Make(MapiError.NotEnoughDisk, "MAPI_E_NOT_ENOUGH_DISK: " + e.Message);
         }
      }
   }

   public interface iRDOStores
   {
      RDOStore DefaultStore { get; }
   }

   public class RDOStores : iRDOStores
   {
      /// <summary>
      /// This stub keeps only the default store, which LogonPstStore sets and Logoff clears. The
      /// Redemption RDOStores is also a collection, with Count, Item and enumeration over every
      /// store of the session.
      /// </summary>
      public RDOStore DefaultStore { get; internal set; }
   }

   public class RDOStore
   {
      internal readonly StoreData Data;
      readonly RDOSession session;

      internal RDOStore(StoreData data, RDOSession session) { Data = data; this.session = session; }

      public string EntryID { get { return MapiError.Hex(Data.IdBytes(0)); } }

      public string Name
      {
         get { return Data.Name; }
         set { Data.Name = value; Data.Save(); }
      }

      public bool Default { get { return session.Stores.DefaultStore == this; } }

      public RDOFolder IPMRootFolder { get { return new RDOFolder2(Data.Root); } }

      public RDOFolder GetFolderFromID(string EntryIDFolder)
      {
         int nid = Data.ParseId(EntryIDFolder);
         var f = Data.AllFolders().FirstOrDefault(x => x.Nid == nid);
         if (f == null) throw MapiError.NotFoundError("no folder with EntryID " + EntryIDFolder);
         return new RDOFolder2(f);
      }

      public RDOMail GetMessageFromID(string EntryIDMessage)
      {
         int nid = Data.ParseId(EntryIDMessage);
         var m = Data.AllFolders().SelectMany(f => f.Messages).FirstOrDefault(x => x.Nid == nid);
         if (m == null) throw MapiError.NotFoundError("no message with EntryID " + EntryIDMessage);
         return new RDOMail(m);
      }

      public RDOFolder GetDefaultFolder(rdoDefaultFolders FolderType)
      {
         var f = Data.AllFolders().FirstOrDefault(x => x.DefaultKind == (int)FolderType);
         if (f == null) throw MapiError.NotFoundError("the store has no default folder " + FolderType);
         return new RDOFolder2(f);
      }
   }

   public class RDOPstStore : RDOStore
   {
      internal RDOPstStore(StoreData data, RDOSession session) : base(data, session) { }

      public string PstPath { get { return Data.Path; } }
   }
}
