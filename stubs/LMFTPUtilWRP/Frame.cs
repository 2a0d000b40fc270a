// Stand-in for Frame of LMFTPUtilWRP, the maker's COM helper (see README): the flat list of every
// file under a folder on disk.
using System.IO;

namespace LMFTPUtilWRP
{
    public class Frame
    {
        string[] files = new string[0];

        public void GetNetworkTreeFromDiskTree(string path)
        {
            files = Directory.GetFiles(path.Replace('\\', '/'), "*", SearchOption.AllDirectories);
        }

        public string[] GetFlatList()
        {
            return files;
        }
    }
}
