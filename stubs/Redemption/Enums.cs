// Stand-in for the Redemption library (Outlook/MAPI COM server), used because that cannot run here.
// Enumerations, error codes and small helpers shared by the other files.
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace Redemption
{
   public enum rdoItemType
   {
      olMailItem = 0, olAppointmentItem = 1, olContactItem = 2, olTaskItem = 3, olJournalItem = 4
   }

   public enum rdoDefaultFolders
   {
      olFolderDeletedItems = 3, olFolderOutbox = 4, olFolderSentMail = 5, olFolderInbox = 6,
      olFolderCalendar = 9, olFolderContacts = 10, olFolderDrafts = 16, olFolderJunk = 23
   }

   public enum TxStoreKind { skPstUnicode = 2 }

   public enum RestrictionKind { RES_AND = 0, RES_NOT = 2, RES_CONTENT = 3, RES_PROPERTY = 4 }

   public enum PropsRelop { RELOP_GE = 3, RELOP_NE = 5 }

   public enum ContentFuzzyLevel { FL_IGNORECASE = 0x10000 }

   /// <summary>Property tags (any Int32 tag may be cast to this type).</summary>
   public enum MAPITags
   {
      PR_SENSITIVITY = 0x00360003,
      PR_SUBJECT = 0x0037001E,
      PR_MESSAGE_FLAGS = 0x0E070003,
      PR_ENTRYID = 0x0FFF0102,
      PR_LAST_MODIFICATION_TIME = 0x30080040
   }

   /// <summary>Property IDs (upper 16 bits of a tag) the stand-in computes or sets itself.</summary>
   internal static class P
   {
      public const int MessageClass = 0x001A, Sensitivity = 0x0036, Subject = 0x0037, ClientSubmitTime = 0x0039;
      public const int MessageFlags = 0x0E07, AttrHidden = 0x10F4, ObjectType = 0x0FFE, EntryId = 0x0FFF;
      public const int DisplayName = 0x3001, CreationTime = 0x3007, LastModified = 0x3008, ContainerClass = 0x3613;
      public const int FirstNamed = 0x8000;

      public static int Id(int tag) { return (int)((uint)tag >> 16); }
   }

   internal static class MapiError
   {
      public const int NotFound = unchecked((int)0x8004010F);
      public const int NotEnoughDisk = unchecked((int)0x8004010D);
      public const int LogonFailed = unchecked((int)0x80040111);
      public const int CorruptData = unchecked((int)0x8004011B);
      public const int Collision = unchecked((int)0x80040604);
      // ulContext codes a password-protected store reports.
      public const int NoPassword = 0x30060401, WrongPassword = 0x30060402;

      public static COMException Make(int hr, string message) { return new COMException(message, hr); }
      public static COMException NotFoundError(string what) { return Make(NotFound, "MAPI_E_NOT_FOUND: " + what); }

      public static string Hex(byte[] bytes)
      {
         var sb = new StringBuilder(bytes.Length * 2);
         foreach (byte b in bytes) sb.Append(b.ToString("X2"));
         return sb.ToString();
      }

      public static byte[] FromHex(string hex)
      {
         var bytes = new byte[hex.Length / 2];
         for (int i = 0; i < bytes.Length; i++) bytes[i] = Convert.ToByte(hex.Substring(i * 2, 2), 16);
         return bytes;
      }
   }
}
