// Stand-in for the Redemption library (Outlook/MAPI COM server), used because that cannot run here.
// A message: a working copy of its property bag, committed to the store file by Save.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;

namespace Redemption
{
   public class RDOMail
   {
      internal readonly MessageData Data;
      internal Dictionary<int, object> Props;
      internal List<Dictionary<int, object>> RecipientBags;
      bool gone;

      internal RDOMail(MessageData data)
      {
         Data = data;
         Props = Copy(data.Props, data.Store, data.Store);
         RecipientBags = data.Recipients.Select(r => Copy(r, data.Store, data.Store)).ToList();
      }

      static Dictionary<int, object> Copy(Dictionary<int, object> bag, StoreData from, StoreData to)
      {
         return bag.ToDictionary(kv => from.MapId(kv.Key, to), kv => PropValue.Clone(kv.Value));
      }

      internal object Get(int tag) { return MessageData.Read(Data.Store, Data.Nid, Props, tag); }

      internal void Set(int tag, object value)
      {
         if (value == null) Props.Remove(P.Id(tag));
         else Props[P.Id(tag)] = PropValue.Coerce(tag & 0xFFFF, value);
      }

      int Flags { get { return Get(P.MessageFlags << 16) as int? ?? 0; } }

      void SetFlag(int bit, bool on) { Props[P.MessageFlags] = on ? Flags | bit : Flags & ~bit; }

      static DateTime ToLocal(object utc)
      {
         return utc is DateTime ? DateTime.SpecifyKind((DateTime)utc, DateTimeKind.Utc).ToLocalTime() : new DateTime(4501, 1, 1);
      }

      public string EntryID { get { return MapiError.Hex(Data.EntryIdBytes); } }

      public string MessageClass
      {
         get { return Get(P.MessageClass << 16) as string ?? ""; }
         set { Set((P.MessageClass << 16) | 0x1F, value); }
      }

      public string Subject { get { return Get(P.Subject << 16) as string ?? ""; } }

      public int Sensitivity { get { return Get(P.Sensitivity << 16) as int? ?? 0; } }

      /// <summary>True while the read flag (0x1) of PR_MESSAGE_FLAGS is clear.</summary>
      public bool UnRead
      {
         get { return (Flags & 0x1) == 0; }
         set { SetFlag(0x1, !value); }
      }

      /// <summary>True while the unsent flag (0x8) of PR_MESSAGE_FLAGS is clear.</summary>
      public bool Sent
      {
         get { return (Flags & 0x8) == 0; }
         set { SetFlag(0x8, !value); }
      }

      /// <summary>PR_CLIENT_SUBMIT_TIME in local time.</summary>
      public DateTime SentOn
      {
         get { return ToLocal(Get(P.ClientSubmitTime << 16)); }
         set { Set((P.ClientSubmitTime << 16) | 0x40, value.Kind == DateTimeKind.Utc ? value : DateTime.SpecifyKind(value, DateTimeKind.Local)); }
      }

      /// <summary>PR_LAST_MODIFICATION_TIME in local time.</summary>
      public DateTime LastModificationTime { get { return ToLocal(Get(P.LastModified << 16)); } }

      /// <summary>The task status (PSETID_Task 0x8101), 0 when unset.</summary>
      public int Status
      {
         get { return Get(Data.Store.NamedId(StoreData.NameKey("{00062003-0000-0000-C000-000000000046}", 0x8101)) << 16) as int? ?? 0; }
      }

      /// <summary>Fields(tag): any property by tag; null when missing.</summary>
      public RDOFields Fields { get { return new RDOFields(this); } }

      public RDORecipients Recipients { get { return new RDORecipients(this); } }

      /// <summary>
      /// To a message: copies every property and the recipients onto it (named properties by name);
      /// the target is not saved. To a folder: creates a committed copy there, hidden if this one is.
      /// </summary>
      public RDOMail CopyTo(object Target)
      {
         var mail = Target as RDOMail;
         if (mail == null)
         {
            var folder = ((RDOFolder)Target).Data;
            mail = new RDOMail(new MessageData { Store = folder.Store, Parent = folder, Nid = folder.Store.NewNid(), Associated = Data.Associated });
         }
         StoreData to = mail.Data.Store;
         foreach (var kv in Copy(Props, Data.Store, to)) mail.Props[kv.Key] = kv.Value;
         mail.RecipientBags = RecipientBags.Select(r => Copy(r, Data.Store, to)).ToList();
         if (Target is RDOFolder) mail.Commit();
         return mail;
      }

      /// <summary>Commits the message, setting its modification (and first-time creation) time.</summary>
      public void Save()
      {
         var now = DateTime.SpecifyKind(DateTime.UtcNow, DateTimeKind.Unspecified);
         Props[P.LastModified] = now;
         if (!Props.ContainsKey(P.CreationTime)) Props[P.CreationTime] = now;
         Commit();
      }

      void Commit()
      {
         Data.Props = Copy(Props, Data.Store, Data.Store);
         Data.Recipients = RecipientBags.Select(r => Copy(r, Data.Store, Data.Store)).ToList();
         if (!Data.Parent.Messages.Contains(Data)) Data.Parent.Messages.Add(Data);
         Data.Store.Save();
      }

      /// <summary>
      /// 0 removes the message; 1 moves it to Deleted Items (removes it if it is there or there is none),
      /// where it gets a new EntryID, as a message moved in a PST file does. This object is then gone.
      /// </summary>
      public void Delete(int DeleteFlags = 0)
      {
         if (gone) throw MapiError.NotFoundError("the message was deleted");
         gone = true;
         var deleted = Data.Store.AllFolders().FirstOrDefault(f => f.DefaultKind == (int)rdoDefaultFolders.olFolderDeletedItems);
         Data.Parent.Messages.Remove(Data);
         if (DeleteFlags == 1 && deleted != null && deleted != Data.Parent)
         {
            Data.Parent = deleted;
            Data.Nid = Data.Store.NewNid();
            deleted.Messages.Add(Data);
         }
         Data.Store.Save();
      }

      /// <summary>Shows the message's properties in a small read-only window.</summary>
      public void Display()
      {
         var text = new StringBuilder();
         foreach (var kv in Props.OrderBy(kv => kv.Key))
         {
            string name = kv.Key < P.FirstNamed ? ((kv.Key << 16) | PropValue.TypeOf(kv.Value)).ToString("X8") : Data.Store.NameOf(kv.Key);
            object v = kv.Value;
            string value = v is byte[] ? MapiError.Hex((byte[])v) : v is object[] ? string.Join("; ", (object[])v) : Convert.ToString(v);
            text.AppendLine(name + "  " + value);
         }
         var box = new TextBox
         {
            Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, WordWrap = false, Dock = DockStyle.Fill,
            Font = new Font(FontFamily.GenericMonospace, 9), Text = text.ToString()
         };
         var form = new Form { Text = Subject, Size = new Size(640, 420), StartPosition = FormStartPosition.CenterScreen };
         form.Controls.Add(box);
         form.Show();
      }
   }

   /// <summary>Fields(tag) of a message: get returns null for a missing property; set null removes it.</summary>
   public class RDOFields
   {
      readonly RDOMail mail;

      internal RDOFields(RDOMail mail) { this.mail = mail; }

      public object this[object PropTag]
      {
         get { return mail.Get(Convert.ToInt32(PropTag)); }
         set { mail.Set(Convert.ToInt32(PropTag), value); }
      }
   }

   public class RDORecipients
   {
      readonly RDOMail mail;

      internal RDORecipients(RDOMail mail) { this.mail = mail; }

      public void Clear() { mail.RecipientBags.Clear(); }
   }
}
