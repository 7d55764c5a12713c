// Stand-in for the Redemption library (Outlook/MAPI COM server), used because that cannot run here.
// Folders, their subfolder collections and their item collections.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Redemption
{
   public interface IRDOFolder
   {
      string EntryID { get; }
      string Name { get; }
      string FolderPath { get; }
      int DefaultItemType { get; }
      string DefaultMessageClass { get; }
      RDOItems Items { get; }
      RDOFolders Folders { get; }
      int GetIDsFromNames(string guid, object ID);
   }

   public class RDOFolder : IRDOFolder
   {
      internal readonly FolderData Data;
      RDOFolders folders;

      internal RDOFolder(FolderData data) { Data = data; }

      public string EntryID { get { return MapiError.Hex(Data.EntryIdBytes); } }
      public string Name { get { return Data.Name; } }
      public int DefaultItemType { get { return Data.DefaultItemType; } }
      public string DefaultMessageClass { get { return Data.DefaultMessageClass; } }

      /// <summary>\\store name\folder\subfolder, each name escaped (% first, then / and \).</summary>
      public string FolderPath
      {
         get
         {
            string path = "";
            for (var f = Data; f.Parent != null; f = f.Parent)
               path = "\\" + f.Name.Replace("%", "%25").Replace("/", "%2F").Replace("\\", "%5C") + path;
            return "\\\\" + Data.Store.Name + path;
         }
      }

      public RDOItems Items { get { return new RDOItems(Data, false); } }
      public RDOItems HiddenItems { get { return new RDOItems(Data, true); } }
      public RDOFolders Folders { get { return folders ?? (folders = new RDOFolders(Data)); } }
      public RDOFolder Parent { get { return Data.Parent == null ? null : new RDOFolder2(Data.Parent); } }
      public object MAPIOBJECT { get { return this; } }

      /// <summary>The tag (type bits 0) of a named property: ID is an Int32 LID or a string name.</summary>
      public int GetIDsFromNames(string guid, object ID)
      {
         return Data.Store.NamedId(StoreData.NameKey(guid, ID)) << 16;
      }
   }

   public class RDOFolder2 : RDOFolder
   {
      internal RDOFolder2(FolderData data) : base(data) { }
   }

   public class RDOFolders
   {
      readonly FolderData parent;
      readonly MAPITable table;

      internal RDOFolders(FolderData parent)
      {
         this.parent = parent;
         table = new MAPITable(() => parent.Children);
      }

      public int Count { get { return parent.Children.Count; } }

      /// <summary>The hierarchy table; Item(int) follows its current order.</summary>
      public MAPITable MAPITable { get { return table; } }

      /// <summary>A 1-based index, or a child's name (ignoring case; null when there is none).</summary>
      public RDOFolder this[object Index]
      {
         get
         {
            var name = Index as string;
            if (name != null)
            {
               var f = parent.Children.FirstOrDefault(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase));
               return f == null ? null : new RDOFolder2(f);
            }
            var rows = table.Rows;
            int i = Convert.ToInt32(Index);
            if (i < 1 || i > rows.Count) throw MapiError.NotFoundError("no subfolder number " + i);
            return new RDOFolder2((FolderData)rows[i - 1]);
         }
      }

      /// <summary>Creates a subfolder; FolderType is a container class (or an olFolder number).</summary>
      public RDOFolder Add(string Name, object FolderType = null)
      {
         if (this[Name] != null) throw MapiError.Make(MapiError.Collision, "MAPI_E_COLLISION: a folder named " + Name + " exists");
         string cls = FolderType as string ?? "IPF.Note";
         if (FolderType != null && !(FolderType is string))
         {
            switch (Convert.ToInt32(FolderType))
            {
               case 9: cls = "IPF.Appointment"; break;
               case 10: cls = "IPF.Contact"; break;
               case 11: cls = "IPF.Journal"; break;
               case 12: cls = "IPF.StickyNote"; break;
               case 13: cls = "IPF.Task"; break;
            }
         }
         var f = new FolderData { Store = parent.Store, Parent = parent, Nid = parent.Store.NewNid(), Name = Name, ContainerClass = cls };
         parent.Children.Add(f);
         table.Invalidate();
         parent.Store.Save();
         return new RDOFolder2(f);
      }
   }

   /// <summary>The committed messages of a folder: the normal ones, or the hidden (associated) ones.</summary>
   public class RDOItems : IEnumerable
   {
      readonly FolderData folder;
      readonly bool associated;
      MAPITable table;

      internal RDOItems(FolderData folder, bool associated) { this.folder = folder; this.associated = associated; }

      IEnumerable<MessageData> List { get { return folder.Messages.Where(m => m.Associated == associated); } }

      public int Count { get { return List.Count(); } }

      public MAPITable MAPITable { get { return table ?? (table = new MAPITable(() => List)); } }

      /// <summary>A new message of this folder; it is committed by Save.</summary>
      public RDOMail Add(object Type = null)
      {
         var m = new MessageData { Store = folder.Store, Parent = folder, Nid = folder.Store.NewNid(), Associated = associated };
         m.Props[P.MessageClass] = Type as string ?? "IPM.Note";
         m.Props[P.Sensitivity] = 0;
         m.Props[P.MessageFlags] = 0x1 | 0x8;
         return new RDOMail(m);
      }

      public IEnumerator GetEnumerator()
      {
         return List.Select(m => new RDOMail(m)).ToList().GetEnumerator();
      }
   }
}
