/*
 * Holds filter settings for each item type as plain data. A base class carries a private-item
 * flag, a category flag and a category list, and each subclass adds the options for its item kind.
 * Mail, journal and appointment filters add an old-item flag and a day count, the tasks filter
 * adds a completed flag, and the contacts filter adds nothing. None of these classes applies a
 * filter; they only keep values passed to constructors or set through properties, without
 * validating them.
 */
using System.Collections.Specialized;

namespace Sync2PST
{
    /// <summary>
    /// Base for every item-kind filter; subclasses reach these fields only through the properties
    /// and the base constructor.
    /// </summary>
    public class FTFilter
    {
        private bool excludePrivate;
        private bool syncCategories;
        /// <summary>
        /// Can hold null after construction or after the setter is given null; the SyncedCategories
        /// getter covers that case.
        /// </summary>
        private StringCollection syncedCategories;

        public bool ExcludePrivate
        {
            get { return excludePrivate; }
            set { excludePrivate = value; }
        }

        public bool SyncCategories
        {
            get { return syncCategories; }
            set { syncCategories = value; }
        }

        public StringCollection SyncedCategories
        {
            // Creates an empty collection on first read when the field is null, so callers can add
            // categories without a null check; a stored null is replaced rather than returned.
            get { if (syncedCategories == null) syncedCategories = new StringCollection(); return syncedCategories; }
            set { syncedCategories = value; }
        }

        /// <summary>
        /// Stores the arguments as given; a null list stays null until SyncedCategories is first
        /// read.
        /// </summary>
        public FTFilter(bool excludePrivate, bool syncCategories, StringCollection syncedCategories)
        {
            this.excludePrivate = excludePrivate;
            this.syncCategories = syncCategories;
            this.syncedCategories = syncedCategories;
        }
    }

    public class FTMailsFilter : FTFilter
    {
        private bool excludeOldItems;
        private int excludedOldItemsDaysCount;

        public bool ExcludeOldItems
        {
            get { return excludeOldItems; }
            set { excludeOldItems = value; }
        }

        /// <summary>
        /// Kept exactly as passed: zero or negative counts are not rejected here.
        /// </summary>
        public int ExcludedOldItemsDaysCount
        {
            get { return excludedOldItemsDaysCount; }
            set { excludedOldItemsDaysCount = value; }
        }

        /// <summary>
        /// Through the base constructor, excludeCategories lands in SyncCategories and
        /// exludedCategories in SyncedCategories.
        /// </summary>
        public FTMailsFilter(bool excludePrivate, bool excludeOldItems, int excludedOldItemsDaysCount, bool excludeCategories, StringCollection exludedCategories)
            : base(excludePrivate, excludeCategories, exludedCategories)
        {
            this.excludeOldItems = excludeOldItems;
            this.excludedOldItemsDaysCount = excludedOldItemsDaysCount;
        }
    }

    public class FTJournalFilter : FTFilter
    {
        private bool excludeOldItems;
        private int excludedOldItemsDaysCount;

        public bool ExcludeOldItems
        {
            get { return excludeOldItems; }
            set { excludeOldItems = value; }
        }

        public int ExcludedOldItemsDaysCount
        {
            get { return excludedOldItemsDaysCount; }
            set { excludedOldItemsDaysCount = value; }
        }

        public FTJournalFilter(bool excludePrivate, bool excludeOldItems, int excludedOldItemsDaysCount, bool excludeCategories, StringCollection exludedCategories)
            : base(excludePrivate, excludeCategories, exludedCategories)
        {
            this.excludeOldItems = excludeOldItems;
            this.excludedOldItemsDaysCount = excludedOldItemsDaysCount;
        }
    }

    public class FTAppointmentsFilter : FTFilter
    {
        private bool excludeOldItems;
        private int excludedOldItemsDaysCount;

        public bool ExcludeOldItems
        {
            get { return excludeOldItems; }
            set { excludeOldItems = value; }
        }

        public int ExcludedOldItemsDaysCount
        {
            get { return excludedOldItemsDaysCount; }
            set { excludedOldItemsDaysCount = value; }
        }

        public FTAppointmentsFilter(bool excludePrivate, bool excludeOldItems, int excludedOldItemsDaysCount, bool excludeCategories, StringCollection exludedCategories)
            : base(excludePrivate, excludeCategories, exludedCategories)
        {
            this.excludeOldItems = excludeOldItems;
            this.excludedOldItemsDaysCount = excludedOldItemsDaysCount;
        }
    }

    /// <summary>
    /// Adds no settings of its own and relies entirely on the base flags and category list.
    /// </summary>
    public class FTContactsFilter : FTFilter
    {
        public FTContactsFilter(bool excludePrivate, bool excludeCategories, StringCollection exludedCategories)
            : base(excludePrivate, excludeCategories, exludedCategories)
        { }
    }

    public class FTTasksFilter : FTFilter
    {
        private bool excludeCompleted;

        public bool ExcludeCompleted
        {
            get { return excludeCompleted; }
            set { excludeCompleted = value; }
        }

        /// <summary>
        /// Routes the category arguments to the base in the same way as the other subclasses and
        /// stores excludeCompleted separately.
        /// </summary>
        public FTTasksFilter(bool excludePrivate, bool excludeCompleted, bool excludeCategories, StringCollection exludedCategories)
            : base(excludePrivate, excludeCategories, exludedCategories)
        {
            this.excludeCompleted = excludeCompleted;
        }
    }
}
