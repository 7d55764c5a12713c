/*
 * Tests FTMapi's filter and folder helpers against PST stores opened through Redemption's RDO
 * classes. Each instance gets its own temporary directory; OpenStore logs a new RDOSession onto a
 * PST file there and records the session so that Dispose can log all of them off before it deletes
 * the directory. The filter tests add items with chosen properties, build a settings object and
 * compare the subjects that remain once FTMapi.ApplyMapiFilter has restricted the folder's table.
 * The other tests cover CreateFolder rebuilding a folder path in another store, and the helpers
 * for paths and message classes.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using Redemption;
using Sync2PST;
using Xunit;

namespace CSharpTests
{
    public class FTMapiTests : IDisposable
    {
        /// <summary>
        /// Property tags carry their type in the low word: 0x001F is a Unicode string, 0x0003 a
        /// 32-bit integer and 0x0040 a time.
        /// </summary>
        private const int PR_SUBJECT = 0x0037001F;
        private const int PR_SENSITIVITY = 0x00360003;
        private const int PR_MESSAGE_DELIVERY_TIME = 0x0E060040;
        /// <summary>
        /// Named-property sets: FTMapi.GetProperty combines one of these with a numeric id or a
        /// name and a type to get a tag that can be used in item.Fields.
        /// </summary>
        private const string PSETID_Appointment = "{00062002-0000-0000-C000-000000000046}";
        private const string PSETID_Task = "{00062003-0000-0000-C000-000000000046}";
        private const string PSETID_Log = "{0006200A-0000-0000-C000-000000000046}";
        private const string PS_PUBLIC_STRINGS = "{00020329-0000-0000-C000-000000000046}";

        private readonly string dir = Path.Combine(Path.GetTempPath(), "ftmapi-" + Guid.NewGuid().ToString("N"));
        private readonly List<RDOSession> sessions = new List<RDOSession>();

        public FTMapiTests()
        {
            Directory.CreateDirectory(dir);
        }

        public void Dispose()
        {
            foreach (var session in sessions) session.Logoff();
            Directory.Delete(dir, true);
        }

        private RDOStore OpenStore(string name)
        {
            var session = new RDOSession();
            sessions.Add(session);
            // The name gives both the PST file name and the store's display name, which the
            // CreateFolder test expects at the start of the folder path.
            return session.LogonPstStore(Path.Combine(dir, name + ".pst"), TxStoreKind.skPstUnicode, name);
        }

        private RDOFolder NewFolder(string containerClass)
        {
            return OpenStore("store").IPMRootFolder.Folders.Add("Folder", containerClass);
        }

        // Saves an item with a subject and sensitivity; set gives it more properties first.
        private static void AddItem(RDOFolder folder, string subject, int sensitivity = 0, Action<RDOMail> set = null)
        {
            // A sensitivity of 2 is MAPI's private level, which the filter tests expect to be
            // dropped.
            RDOMail item = folder.Items.Add("IPM.Note");
            item.Fields[PR_SUBJECT] = subject;
            item.Fields[PR_SENSITIVITY] = sensitivity;
            set?.Invoke(item);
            item.Save();
        }

        private static void Categories(RDOMail item, RDOFolder folder, params string[] categories)
        {
            // Keywords in PS_PUBLIC_STRINGS with type 0x101E, a multi-valued string, holds the
            // item's categories.
            item.Fields[FTMapi.GetProperty(folder, PS_PUBLIC_STRINGS, "Keywords", 0x101E)] = categories;
        }

        private static StringCollection List(params string[] values)
        {
            var list = new StringCollection();
            list.AddRange(values);
            return list;
        }

        // Reads the folder's table the way the sync does: filter, columns, sort, then rows to the end.
        private static List<string> Visible(RDOFolder folder, object settings, MAPITable table = null)
        {
            // A caller that passes in a table can filter it twice, which shows that the second
            // filter replaces the first.
            table = table ?? folder.Items.MAPITable;
            // The filter is applied first. Setting Columns and Sort then resets the read position,
            // and goToFirst rewinds again, so reading always starts at the first row.
            FTMapi.ApplyMapiFilter(table.Filter, folder, settings);
            table.Columns = new[] { PR_SUBJECT };
            // An ascending sort on subject gives a fixed order for the assertions, for example
            // "keep" before "no category".
            table.Sort(PR_SUBJECT, false);
            table.goToFirst();
            var subjects = new List<string>();
            // GetRow gives null after the last row, which ends the loop.
            for (var row = (object[])table.GetRow(); row != null; row = (object[])table.GetRow())
                subjects.Add((string)row[0]);
            return subjects;
        }

        [Fact]
        public void MailFilterDropsPrivateOldAndExcludedCategoryItems()
        {
            RDOFolder folder = NewFolder("IPF.Note");
            DateTime recent = DateTime.UtcNow.AddDays(-5);
            AddItem(folder, "keep", 0, m => { m.Fields[PR_MESSAGE_DELIVERY_TIME] = recent; Categories(m, folder, "Work"); });
            AddItem(folder, "no category", 0, m => m.Fields[PR_MESSAGE_DELIVERY_TIME] = recent);
            AddItem(folder, "private", 2, m => m.Fields[PR_MESSAGE_DELIVERY_TIME] = recent);
            AddItem(folder, "old", 0, m => m.Fields[PR_MESSAGE_DELIVERY_TIME] = DateTime.UtcNow.AddDays(-40));
            AddItem(folder, "personal", 0, m => { m.Fields[PR_MESSAGE_DELIVERY_TIME] = recent; Categories(m, folder, "Work", "personal"); });

            // The expected result drops the private item, the 40-day-old item with a limit of 30,
            // and the item tagged "personal" even though the list holds "Personal", so the
            // category match ignores case. An item with no categories stays.
            var settings = new FTMailsFilter(true, true, 30, true, List("Personal"));

            Assert.Equal(new[] { "keep", "no category" }, Visible(folder, settings));
        }

        [Fact]
        public void AppointmentFilterComparesStartTimeWithDaysCount()
        {
            RDOFolder folder = NewFolder("IPF.Appointment");
            // 0x820D in the appointment set is the appointment's start time, with type 0x40
            // (time).
            int start = FTMapi.GetProperty(folder, PSETID_Appointment, 0x820D, 0x40);
            AddItem(folder, "recent", 0, m => m.Fields[start] = DateTime.UtcNow.AddDays(-10));
            AddItem(folder, "old", 0, m => m.Fields[start] = DateTime.UtcNow.AddDays(-40));
            AddItem(folder, "private", 2, m => m.Fields[start] = DateTime.UtcNow);

            var settings = new FTAppointmentsFilter(true, true, 30, false, null);

            // Start times of -10 and -40 days against a limit of 30 keep only "recent", and the
            // private item is dropped even though it starts now.
            Assert.Equal(new[] { "recent" }, Visible(folder, settings));
        }

        [Fact]
        public void JournalFilterComparesLogStartWithDaysCount()
        {
            RDOFolder folder = NewFolder("IPF.Journal");
            // 0x8706 in the log set is the journal entry's start time; against a limit of 7 days,
            // -2 days is kept and -9 days is dropped.
            int logStart = FTMapi.GetProperty(folder, PSETID_Log, 0x8706, 0x40);
            AddItem(folder, "recent", 0, m => m.Fields[logStart] = DateTime.UtcNow.AddDays(-2));
            AddItem(folder, "old", 0, m => m.Fields[logStart] = DateTime.UtcNow.AddDays(-9));

            var settings = new FTJournalFilter(false, true, 7, false, null);

            Assert.Equal(new[] { "recent" }, Visible(folder, settings));
        }

        [Fact]
        public void TaskFilterDropsCompletedTasks()
        {
            RDOFolder folder = NewFolder("IPF.Task");
            // 0x8101 in the task set is the task status, where 1 means in progress and 2 means
            // complete.
            int status = FTMapi.GetProperty(folder, PSETID_Task, 0x8101, 0x3);
            AddItem(folder, "in progress", 0, m => m.Fields[status] = 1);
            AddItem(folder, "completed", 0, m => m.Fields[status] = 2);

            var settings = new FTTasksFilter(false, true, false, null);

            Assert.Equal(new[] { "in progress" }, Visible(folder, settings));
        }

        [Fact]
        public void ContactFilterDropsPrivateAndExcludedCategoryItems()
        {
            RDOFolder folder = NewFolder("IPF.Contact");
            AddItem(folder, "friend", 0, m => Categories(m, folder, "Friends"));
            AddItem(folder, "private", 2);
            AddItem(folder, "client", 0, m => Categories(m, folder, "CLIENTS"));

            var settings = new FTContactsFilter(true, true, List("clients"));

            Assert.Equal(new[] { "friend" }, Visible(folder, settings));
        }

        [Fact]
        public void FilterWithNothingSetLeavesTableUnrestricted()
        {
            RDOFolder folder = NewFolder("IPF.Note");
            AddItem(folder, "normal");
            AddItem(folder, "private", 2);
            MAPITable table = folder.Items.MAPITable;
            // With only the first flag set, only the private item is removed.
            Assert.Equal(new[] { "normal" }, Visible(folder, new FTMailsFilter(true, false, 0, false, null), table));

            // The same table with nothing set: the earlier restriction must not carry over.
            Assert.Equal(new[] { "normal", "private" }, Visible(folder, new FTMailsFilter(false, false, 0, true, List()), table));
            // Null settings on a fresh table also leave every item visible.
            Assert.Equal(new[] { "normal", "private" }, Visible(folder, null));
        }

        [Fact]
        public void CreateFolderCreatesParentsWithSourceTypesAndReusesExistingFolder()
        {
            RDOStore source = OpenStore("source");
            RDOStore destination = OpenStore("destination");
            // "Plans/2024" is a single folder name that contains a slash, which the expected path
            // below writes as %2F.
            RDOFolder plans = source.IPMRootFolder.Folders.Add("Plans/2024", "IPF.Task");
            RDOFolder meetings = plans.Folders.Add("Meetings", "IPF.Appointment");

            // Given the source path of Meetings, CreateFolder must build the missing parent in the
            // destination with the source parent's task type, and then Meetings with its
            // appointment type.
            IRDOFolder created = FTMapi.CreateFolder(destination, source, meetings.FolderPath, meetings.DefaultMessageClass);

            RDOFolder parent = destination.IPMRootFolder.Folders["Plans/2024"];
            Assert.Equal((int)rdoItemType.olTaskItem, parent.DefaultItemType);
            Assert.Equal(parent.Folders["Meetings"].EntryID, created.EntryID);
            Assert.Equal((int)rdoItemType.olAppointmentItem, created.DefaultItemType);
            Assert.Equal(@"\\destination\Plans%2F2024\Meetings", created.FolderPath);

            // A second call with the same path returns the existing folder, and the parent still
            // has one subfolder.
            IRDOFolder again = FTMapi.CreateFolder(destination, source, meetings.FolderPath, meetings.DefaultMessageClass);

            Assert.Equal(created.EntryID, again.EntryID);
            Assert.Equal(1, destination.IPMRootFolder.Folders["Plans/2024"].Folders.Count);
            // A path that names only the store gives no folder, not the root.
            Assert.Null(FTMapi.CreateFolder(destination, source, @"\\source", "IPM.Note"));
        }

        [Theory]
        [InlineData(@"\\Mailbox\Inbox\Sub", @"Inbox\Sub")]
        [InlineData(@"\\Mailbox", "")]
        public void PathWithoutTopNameDropsStoreName(string path, string expected)
        {
            Assert.Equal(expected, FTMapi.PathWithoutTopName(path));
        }

        [Fact]
        public void GetRdoFolderTypeFromItemTypeMapsClassToFolderClass()
        {
            // A message class with a custom suffix still maps to the folder class of its base
            // type.
            Assert.Equal("IPF.Appointment", FTMapi.GetRdoFolderTypeFromItemType("IPM.Appointment.Custom"));
        }
    }
}
