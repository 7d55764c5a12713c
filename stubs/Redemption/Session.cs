// Stand-in for the Redemption library (Outlook/MAPI COM server), used because that cannot run here.
// The session (logon to a store file, or to the "default profile" named by REDEMPTION_STUB_PROFILE) and MAPI utilities.
using System;

namespace Redemption
{
   public class RDOSession
   {
      public const string ProfileVariable = "REDEMPTION_STUB_PROFILE";

      public RDOSession() { Stores = new RDOStores(); }

      public RDOStores Stores { get; private set; }
      public bool LoggedOn { get; private set; }
      public string OutlookVersion { get { return "16.0.0.0"; } }

      /// <summary>Opens the store file at Path (a missing or empty file becomes a new store).</summary>
      public RDOPstStore LogonPstStore(string Path, object Format = null, object DisplayName = null, object Password = null, object Encryption = null)
      {
         var data = StoreData.Open(Path, DisplayName as string, Password as string, Format == null ? 2 : Convert.ToInt32(Format));
         var store = new RDOPstStore(data, this);
         Stores.DefaultStore = store;
         LoggedOn = true;
         return store;
      }

      /// <summary>Logs on to the default profile: the store file named by REDEMPTION_STUB_PROFILE.</summary>
      public void Logon()
      {
         string path = Environment.GetEnvironmentVariable(ProfileVariable);
         if (string.IsNullOrEmpty(path))
            throw MapiError.Make(MapiError.LogonFailed, "MAPI_E_LOGON_FAILED: no default profile (set " + ProfileVariable + " to a PST file)");
         LogonPstStore(path);
      }

      /// <summary>
      /// Ends the session. Every committing call has already written the file, so nothing is written
      /// here: a session kept open for reading must not overwrite what other sessions saved since.
      /// </summary>
      public void Logoff()
      {
         Stores.DefaultStore = null;
         LoggedOn = false;
      }

      public RDOFolder GetDefaultFolder(rdoDefaultFolders FolderType) { return Store.GetDefaultFolder(FolderType); }

      /// <summary>A folder by its path \\store name\folder\subfolder.</summary>
      public RDOFolder GetFolderFromPath(string Path)
      {
         string[] parts = Path.TrimStart('\\').Split('\\');
         RDOFolder folder = Store.IPMRootFolder;
         for (int i = 1; i < parts.Length && folder != null; i++)
            folder = folder.Folders[parts[i].Replace("%2F", "/").Replace("%5C", "\\").Replace("%25", "%")];
         if (folder == null) throw MapiError.NotFoundError("no folder " + Path);
         return folder;
      }

      RDOStore Store
      {
         get
         {
            if (Stores.DefaultStore == null) throw MapiError.Make(MapiError.LogonFailed, "MAPI_E_LOGON_FAILED: the session is not logged on");
            return Stores.DefaultStore;
         }
      }
   }

   public class MAPIUtils
   {
      /// <summary>Bytes as upper-case hex without separators.</summary>
      public string HrArrayToString(object Value) { return MapiError.Hex((byte[])Value); }

      /// <summary>Local time to UTC (the result is never of Kind Local).</summary>
      public DateTime HrLocalToGMT(DateTime Value)
      {
         return Value.Kind == DateTimeKind.Utc ? Value : DateTime.SpecifyKind(Value, DateTimeKind.Local).ToUniversalTime();
      }

      /// <summary>One property of a folder or message; throws MAPI_E_NOT_FOUND when it is missing.</summary>
      public object HrGetOneProp(object MAPIProp, int PropTag)
      {
         var folder = MAPIProp as RDOFolder;
         object value = folder != null ? folder.Data.Get(PropTag) : ((RDOMail)MAPIProp).Get(PropTag);
         if (value == null) throw MapiError.NotFoundError("property " + PropTag.ToString("X8"));
         return value;
      }
   }

   public class MAPIUtilsClass : MAPIUtils { }
}
