// Stand-in for CLMLicence and CLMLicenceClass of LMFTPUtilWRP, the maker's COM helper (HOST.md):
// it keeps what it is given and answers "not licensed, no trial days left". No key, setting,
// date or file changes that; only a test's own code may set TestLicensed.
namespace LMFTPUtilWRP
{
    public class CLMLicence
    {
        // Set only by a test's own code: IsValid then answers licensed.
        public static bool TestLicensed;

        string exePath, appName, serial, guid;

        public void SetActivationData(string exePath, string appName, string guid)
        {
            this.exePath = exePath;
            this.appName = appName;
            this.guid = guid;
        }

        public void Initialise(string exePath, string appName, string serial, string guid)
        {
            SetActivationData(exePath, appName, guid);
            this.serial = serial;
        }

        public void SaveLastID()
        {
        }

        // 0 = not valid.
        public int IsValid(int mode)
        {
            return TestLicensed ? 1 : 0;
        }

        public int GetDaysLeft()
        {
            return 0;
        }

        public bool isExpired()
        {
            return true;
        }
    }

    // The coclass name that Globals creates.
    public class CLMLicenceClass : CLMLicence
    {
    }
}
