/*
 * Builds MAPI table restrictions from per-item-type filter settings and creates folder paths in a
 * store, using the Redemption RDO objects. ApplyMapiFilter picks a branch by the folder's default
 * item type and casts the settings object to the matching filter class. Each branch adds
 * conditions under one AND restriction, resolving named-property tags through GetProperty.
 * CreateFolder walks a backslash path below the store's top name, which PathWithoutTopName strips.
 * It creates missing folders in the destination store and takes each parent's folder class from
 * the same-named folder in a source store via GetRdoFolderTypeFromItemType. No state is kept
 * between calls.
 */
using System;
using System.IO;

using System.Collections.Generic;

using System.Runtime.InteropServices;
using System.Security;
using Redemption;

namespace Sync2PST
{
   /// <summary>
   /// JaldaRel MAPI helping functions for working with table filters and folders
   /// </summary>
   public static class FTMapi
   {
      /// <summary>
      /// Fixed MAPI tags, in which the upper 16 bits hold the property ID and the lower 16 bits the
      /// property type; GetProperty builds the same layout for named properties.
      /// </summary>
      private const int PR_SENSITIVITY_TAG = 0x00360003;
      private const int PR_MESSAGE_DELIVERY_TIME_TAG = 0x0E060040;

      /// <summary>
      /// Property-set GUIDs passed to GetProperty; named properties in these sets have no fixed
      /// tag, so their IDs are looked up on each folder.
      /// </summary>
      private const string PSETID_Appointment = "{00062002-0000-0000-C000-000000000046}";
      private const string PSETID_Task = "{00062003-0000-0000-C000-000000000046}";
      private const string PSETID_Log = "{0006200A-0000-0000-C000-000000000046}";
      private const string PS_PUBLIC_STRINGS = "{00020329-0000-0000-C000-000000000046}";

      /// <summary>
      /// Resets tableFilter and, if the settings ask for it, restricts it to the items to sync from
      /// folder. Every condition is a child of one AND, so an item must pass all of them.
      /// filterSettings must be the filter class that matches the folder's default item type. Null
      /// settings or an empty folder return before Clear is called, so the filter is left
      /// untouched.
      /// </summary>
      public static void ApplyMapiFilter(TableFilter tableFilter, IRDOFolder folder, object filterSettings)
      {
         TableFilter filter = null;
         IRestrictionAnd andRestriction;
         // Set by any branch that adds a condition; Restrict is called only when it is true.
         bool FilterApplied = false;
         rdoItemType rdoFolderDefaultItemType;

         // rule(s) is not set -> exit
         if (filterSettings == null) return;
         // folder has no items -> exit
         if (folder.Items.Count <= 0) return;

         rdoFolderDefaultItemType = (rdoItemType)folder.DefaultItemType;

         filter = tableFilter;
         // Drops conditions left from an earlier use of the filter before the new AND root is set.
         filter.Clear();
         // create parent AND restriction
         andRestriction = filter.SetKind(RestrictionKind.RES_AND) as IRestrictionAnd;

         // Item types with no case below add no conditions, so the cleared filter is not
         // restricted.
         switch (rdoFolderDefaultItemType)
         {

           case rdoItemType.olAppointmentItem:

            FTAppointmentsFilter appSettings = filterSettings as FTAppointmentsFilter;

            // A NOT-EQUAL test on the sensitivity tag drops items whose sensitivity equals 2.
            if (appSettings.ExcludePrivate == true) //check if excludePrivate value is true for appointments filter
            {
               IRestrictionProperty subAnd = andRestriction.Add(RestrictionKind.RES_PROPERTY) as IRestrictionProperty;
               subAnd.relop = PropsRelop.RELOP_NE;
               subAnd.ulPropTag = PR_SENSITIVITY_TAG;
               subAnd.lpProp = 2;
               FilterApplied = true;
               
            }

            // Keeps items whose date is at or after now minus the day count: with a count of 30,
            // items dated more than 30 days ago fail the GE test. The cut-off is converted to UTC
            // before it is stored.
            if (appSettings.ExcludeOldItems == true) //check if excludeOldItems value is true for appointments filter
            {
               IRestrictionProperty subAnd = andRestriction.Add(RestrictionKind.RES_PROPERTY) as IRestrictionProperty;
               subAnd.relop = PropsRelop.RELOP_GE;
               subAnd.ulPropTag = GetProperty(folder, PSETID_Appointment, 0x820D, 0x40);
               DateTime now = System.DateTime.Now;
               now = now.AddDays(-appSettings.ExcludedOldItemsDaysCount);
               subAnd.lpProp = now.ToUniversalTime();
               FilterApplied = true;
            }


            // Each listed keyword adds NOT(content match on Keywords). An item is dropped when any
            // of its Keywords equals any listed keyword, case ignored: with categories A and B, an
            // item tagged b fails. An empty list skips this block.
            if (appSettings.SyncCategories == true && appSettings.SyncedCategories.Count > 0) //check if SyncCategories value is true for appointments filter
            {
                  foreach (string Keyword in appSettings.SyncedCategories)
                  {
                     IRestrictionContent subAndNot = ((andRestriction.Add(RestrictionKind.RES_NOT) as IRestrictionNot)).SetKind(RestrictionKind.RES_CONTENT) as IRestrictionContent;
                     subAndNot.ulFuzzyLevel = ContentFuzzyLevel.FL_IGNORECASE;
                     // Keywords is a string-named property in the public-strings set, so its tag
                     // is resolved again for each keyword.
                     subAndNot.ulPropTag = GetProperty(folder, PS_PUBLIC_STRINGS, "Keywords", 0x101E);
                     subAndNot.lpProp = Keyword;
                  }

               FilterApplied = true;

            }

              break;

           case rdoItemType.olContactItem:

            //similar with above process for contact and journal filter settings respectively

            FTContactsFilter contacts_filter = filterSettings as FTContactsFilter;
            // Contacts get the same sensitivity and keyword conditions as appointments but no age
            // condition.
            if (contacts_filter.ExcludePrivate == true)
            {
               IRestrictionProperty subAnd = andRestriction.Add(RestrictionKind.RES_PROPERTY) as IRestrictionProperty;
               subAnd.relop = PropsRelop.RELOP_NE;
               subAnd.ulPropTag = PR_SENSITIVITY_TAG;
               subAnd.lpProp = 2;
               FilterApplied = true;

            }

            if (contacts_filter.SyncCategories == true && contacts_filter.SyncedCategories.Count > 0)
            {
               foreach (string Keyword in contacts_filter.SyncedCategories)
               {
                  IRestrictionContent subAndNot = ((andRestriction.Add(RestrictionKind.RES_NOT) as IRestrictionNot)).SetKind(RestrictionKind.RES_CONTENT) as IRestrictionContent;
                  subAndNot.ulFuzzyLevel = ContentFuzzyLevel.FL_IGNORECASE;
                  subAndNot.ulPropTag = GetProperty(folder, PS_PUBLIC_STRINGS, "Keywords", 0x101E);
                  subAndNot.lpProp = Keyword;
               }

               FilterApplied = true;

            }

              break;

           case rdoItemType.olJournalItem:

              FTJournalFilter journal_filter = filterSettings as FTJournalFilter;
              if (journal_filter.ExcludePrivate == true)
              {
                 IRestrictionProperty subAnd = andRestriction.Add(RestrictionKind.RES_PROPERTY) as IRestrictionProperty;
                 subAnd.relop = PropsRelop.RELOP_NE;
                 subAnd.ulPropTag = PR_SENSITIVITY_TAG;
                 subAnd.lpProp = 2;
                 FilterApplied = true;

              }

              // Journal age uses a named date property from the log set, and the cut-off is passed
              // as a local DateTime without conversion.
              if (journal_filter.ExcludeOldItems == true)
              {
                 IRestrictionProperty subAnd = andRestriction.Add(RestrictionKind.RES_PROPERTY) as IRestrictionProperty;
                 subAnd.relop = PropsRelop.RELOP_GE;
                 subAnd.ulPropTag = GetProperty(folder, PSETID_Log, 0x8706, 0x40);
                 DateTime now = System.DateTime.Now;
                 subAnd.lpProp = now.AddDays(-journal_filter.ExcludedOldItemsDaysCount);
                 FilterApplied = true;
              }


              if (journal_filter.SyncCategories == true && journal_filter.SyncedCategories.Count > 0)
              {
                 foreach (string Keyword in journal_filter.SyncedCategories)
                 {
                    IRestrictionContent subAndNot = ((andRestriction.Add(RestrictionKind.RES_NOT) as IRestrictionNot)).SetKind(RestrictionKind.RES_CONTENT) as IRestrictionContent;
                    subAndNot.ulFuzzyLevel = ContentFuzzyLevel.FL_IGNORECASE;
                    subAndNot.ulPropTag = GetProperty(folder, PS_PUBLIC_STRINGS, "Keywords", 0x101E);
                    subAndNot.lpProp = Keyword;
                 }

                 FilterApplied = true;

              }

              break;


           case rdoItemType.olMailItem:

              FTMailsFilter mails_filter = filterSettings as FTMailsFilter;
              if (mails_filter.ExcludePrivate == true)
              {
                 IRestrictionProperty subAnd = andRestriction.Add(RestrictionKind.RES_PROPERTY) as IRestrictionProperty;
                 subAnd.relop = PropsRelop.RELOP_NE;
                 subAnd.ulPropTag = PR_SENSITIVITY_TAG;
                 subAnd.lpProp = 2;
                 FilterApplied = true;
              }

              // Mail age is measured on the fixed delivery-time tag, so no named-property lookup
              // is needed; the cut-off is passed as local time.
              if (mails_filter.ExcludeOldItems == true)
              {
                 IRestrictionProperty subAnd = andRestriction.Add(RestrictionKind.RES_PROPERTY) as IRestrictionProperty;
                 subAnd.relop = PropsRelop.RELOP_GE;
                 subAnd.ulPropTag = PR_MESSAGE_DELIVERY_TIME_TAG;
                 DateTime now = System.DateTime.Now;
                 subAnd.lpProp = now.AddDays(-mails_filter.ExcludedOldItemsDaysCount);
                 FilterApplied = true;
              }


              if (mails_filter.SyncCategories == true && mails_filter.SyncedCategories.Count > 0)
              {
                 foreach (string Keyword in mails_filter.SyncedCategories)
                 {
                    IRestrictionContent subAndNot = ((andRestriction.Add(RestrictionKind.RES_NOT) as IRestrictionNot)).SetKind(RestrictionKind.RES_CONTENT) as IRestrictionContent;
                    subAndNot.ulFuzzyLevel = ContentFuzzyLevel.FL_IGNORECASE;
                    subAndNot.ulPropTag = GetProperty(folder, PS_PUBLIC_STRINGS, "Keywords", 0x101E);
                    subAndNot.lpProp = Keyword;
                 }

                 FilterApplied = true;

              }
              break;

           case rdoItemType.olTaskItem:


              FTTasksFilter tasks_filter = filterSettings as FTTasksFilter;
              

              // Tasks have no age condition; when ExcludeCompleted is set, items whose named task
              // property 33025 equals 2 are dropped.
              if (tasks_filter.ExcludeCompleted == true)
              {
                 IRestrictionProperty subAnd = andRestriction.Add(RestrictionKind.RES_PROPERTY) as IRestrictionProperty;
                 subAnd.relop = PropsRelop.RELOP_NE;
                 subAnd.ulPropTag = GetProperty(folder, PSETID_Task, 33025, 0x3);
                 subAnd.lpProp = 2;
                 FilterApplied = true;
              }

              if (tasks_filter.ExcludePrivate == true)
              {
                 IRestrictionProperty subAnd = andRestriction.Add(RestrictionKind.RES_PROPERTY) as IRestrictionProperty;
                 subAnd.relop = PropsRelop.RELOP_NE;
                 subAnd.ulPropTag = PR_SENSITIVITY_TAG;
                 subAnd.lpProp = 2;
                 FilterApplied = true;
              }

              if (tasks_filter.SyncCategories == true && tasks_filter.SyncedCategories.Count > 0)
              {
                 foreach (string Keyword in tasks_filter.SyncedCategories)
                 {
                    IRestrictionContent subAndNot = ((andRestriction.Add(RestrictionKind.RES_NOT) as IRestrictionNot)).SetKind(RestrictionKind.RES_CONTENT) as IRestrictionContent;
                    subAndNot.ulFuzzyLevel = ContentFuzzyLevel.FL_IGNORECASE;
                    subAndNot.ulPropTag = GetProperty(folder, PS_PUBLIC_STRINGS, "Keywords", 0x101E);
                    subAndNot.lpProp = Keyword;
                 }

                 FilterApplied = true;

              }
              break;

         }


            // Restrict runs only when at least one condition was added, so an AND with no children
            // is never applied.
            if (FilterApplied) filter.Restrict();
            

      }


      /// <summary>
      /// Returns MAPI property tag
      /// </summary>
      /// <param name="folder">RDOFolder object for which property tag is retrieved</param>
      /// <param name="guid">Guid of property</param>
      /// <param name="propID">ID of property</param>
      /// <param name="typeID">Type of property</param>
      /// <returns>Returns MAPI property tag</returns>
      public static Int32 GetProperty(IRDOFolder folder, string guid, Int32 propID, Int32 typeID)
      {
         // The tag from GetIDsFromNames is combined with typeID by OR, which fills the low 16 type
         // bits when they are zero: 0x85100000 | 0x40 gives 0x85100040.
         return folder.GetIDsFromNames(guid, propID) | typeID;
      }      

      /// <summary>
      /// Returns MAPI property tag
      /// </summary>
      /// <param name="folder">RDOFolder object for which property tag is retrieved</param>
      /// <param name="guid">Guid of property</param>
      /// <param name="propID">Name of property</param>
      /// <param name="typeID">Type of property</param>
      /// <returns>Returns MAPI property tag</returns>
      public static Int32 GetProperty(IRDOFolder folder, string guid, string propID, Int32 typeID)
      {
         // Works like the numeric overload, but the property is named by a string, as for
         // Keywords.
         return folder.GetIDsFromNames(guid, propID) | typeID;
      }

         
      
      /// <summary>
      /// Creates Outlook folder and all non-existent parents in the folderPath
      /// </summary>
      /// <param name="rdoStore">Store in what folder is created</param>
      /// <param name="sourceStore">Store whose folders give the types of the parent folders</param>
      /// <param name="folderPath">Path of folder that is created</param>
      /// <param name="folderType">Type of folder items (olFolderCalendar, olFolderContacts, olFolderInbox, ...)</param>
      /// <returns>Returns RDOFolder object for created folder</returns>
      public static IRDOFolder CreateFolder(RDOStore rdoStore, RDOStore sourceStore,  string folderPath, Object folderType)
      {


         // Any exception in the walk, including in the path helpers, makes the method return null
         // instead of a partial result.
         try
         {
            // Strips the leading two characters and the store's top name, leaving a path relative
            // to the IPM root.
            folderPath = PathWithoutTopName(folderPath);

            IRDOFolder subFolderDestination = rdoStore.IPMRootFolder;
            IRDOFolder destinationTmp = null;

            IRDOFolder subFolderSource = sourceStore.IPMRootFolder;
            IRDOFolder sourceTmp = null;


            // Empty parts from doubled or trailing backslashes are dropped; if nothing remains,
            // the loop does not run and null is returned.
            List<string> folders = new List<string>(folderPath.Split(new char[] { '\\' }, StringSplitOptions.RemoveEmptyEntries));
            object rdoFolderType = null;

            // Destination and source are walked in step, so each parent level can copy the folder
            // class of the same-named source folder.
            for (int i = 0; i < folders.Count; i++)
            {
               string tt = folders[i];

               // Bug fix (%2F) and (%25): %25 is undone last, so a name holding "%2F" keeps it.
               tt = tt.Replace("%2F", "/");
               tt = tt.Replace("%5C", "\\");
               tt = tt.Replace("%25", "%");


               destinationTmp = subFolderDestination.Folders[tt] as IRDOFolder;
               sourceTmp     = subFolderSource.Folders[tt] as IRDOFolder;

               // Only the last part uses the requested folderType, and its string form goes
               // through the same class mapping.
               if (i == folders.Count - 1)
               {
                  rdoFolderType = FTMapi.GetRdoFolderTypeFromItemType(folderType.ToString());
               }
               else
               {
                  if (sourceTmp != null)
                  {
                     rdoFolderType = GetRdoFolderTypeFromItemType(sourceTmp.DefaultMessageClass);
                  }
                  else
                  {
                     // A parent that the source lookup did not find is created as a mail folder.
                     rdoFolderType = "IPF.Note";
                  }
               }

               // A failing Add is swallowed and leaves destinationTmp null, which the next level
               // or the return then sees.
               try
               {
                  if (destinationTmp == null)
                  {
                     destinationTmp = subFolderDestination.Folders.Add(tt, rdoFolderType) as IRDOFolder;
                  }
               }
               catch
               { }

               subFolderDestination = destinationTmp;
               subFolderSource      = sourceTmp;
            }

            // Returns the folder for the last path part, whether it existed or was just created.
            return destinationTmp;
         }
         catch
         {
            return null;
         }

      }


      /// <summary>
      /// Expects a path of the form \\Top\A\B and returns A\B; \\Top alone gives an empty string.
      /// Inputs shorter than two characters make Substring throw.
      /// </summary>
      public static string PathWithoutTopName(string folderPath)
      {
         // remove first to \\ symbols
         folderPath = folderPath.Substring(2);

         // remove top level
         int index = folderPath.IndexOf(@"\");

         if (index >= 0)
             return folderPath.Substring(index + 1);

         else if (index == -1)
            return "";

         else
            return folderPath;

      }


      /// <summary>
      /// Maps a message or folder class to a folder class by its first two dot-separated parts:
      /// IPM.Appointment.Custom becomes IPM.Appointment, then IPF.Appointment. Unknown classes map
      /// to IPF.Note. IndexOf throws for strings shorter than four characters, since the search
      /// starts at index 4.
      /// </summary>
      public static string GetRdoFolderTypeFromItemType(string itemType)
      {
         //Determine position of second occurrence of "."
         Int32 pos = itemType.IndexOf(".", 4);
         string type = "IPF.Note";
         // Index 4 starts the search after the dot in IPM. or IPF., so pos is the second dot; for
         // IPM.Note pos is -1 and the whole string is kept.
         if (pos > 0)
         {
            type = itemType.Substring(0, pos);
         }
         else
         {
            type = itemType;
         }

         //based on MSDN documentation: http://msdn.microsoft.com/en-us/library/cc765719.aspx
         switch (type.ToLower())
         {
            // Lower-casing makes the match case-insensitive, and item classes and folder classes
            // of the same kind map to one folder class.
            case "ipm.appointment": { return "IPF.Appointment"; }
            case "ipf.appointment": { return "IPF.Appointment"; }
            case "ipm.contact":     { return "IPF.Contact"; }
            case "ipf.contact":     { return "IPF.Contact"; }
            case "ipm.activity":    { return "IPF.Journal"; }
            case "ipm.journal":     { return "IPF.Journal"; }
            case "ipf.journal":     { return "IPF.Journal"; }
            case "ipm.note":        { return "IPF.Note"; }
            case "ipf.note":        { return "IPF.Note"; }
            case "ipm.post":        { return "IPF.Note"; }
            case "ipf.post":        { return "IPF.Note"; }
            case "ipm.stickynote":  { return "IPF.StickyNote"; }
            case "ipf.stickynote":  { return "IPF.StickyNote"; }
            case "ipm.task":        { return "IPF.Task"; }
            case "ipf.task":        { return "IPF.Task"; }
            default:                { return "IPF.Note"; }

         }
      }

   }
}
