/*
 * Keeps two separate pairs of store path and password in static fields, read and written through
 * plain properties. The reset methods blank one pair or both. Because the state is static, all
 * code using the class shares the same values.
 */
namespace JaldaRel.StoreAccess
{ 
    public static class FTStoreProvider
    {
        /// <summary>
        /// These fields start as null until assigned. After a reset they hold empty strings
        /// instead, so a check for null alone won't detect a reset.
        /// </summary>
        private static string storePath1;
        private static string storePath2;
        private static string password1;
        private static string password2;
        public static string StorePath1 {

            get { return storePath1; }
            set { storePath1 = value; }

        } // StorePath1

        public static string StorePath2
        {

            get { return storePath2; }
            set { storePath2 = value; }

        } // StorePath2

        public static string Password1
        {

            get { return password1; }
            set { password1 = value; }

        } // Password1

        public static string Password2
        {

            get { return password2; }
            set { password2 = value; }

        } // Password2

        public static void Reset1()
        {

            StorePath1 = "";
            Password1 = "";

        } // Reset1


        public static void Reset2()
        {

            StorePath2 = "";
            Password2 = "";

        } // Reset2


        /// <summary>
        /// Clears pair 1 and then pair 2. The two pairs share no state, so the order has no effect.
        /// </summary>
        public static void Reset()
        {

            FTStoreProvider.Reset1();
            FTStoreProvider.Reset2();

        } // Reset

    } // FTStoreProvider

} // namespace
