/*
 * Finds where the app and its data live. The constructor fills static state that FindDatabase
 * needs, so it must run first. FindDatabase checks the app's own data folder, then each known
 * storage-card name.
 */
using System.Collections;
using System.IO;
using System.Reflection;

namespace it.priradex.pda.utils
{
	public class StorageInfo
	{
		private static ArrayList StoragePaths;
		private static string storagePath;

		public StorageInfo()
		{
			StoragePaths = new ArrayList();
			StoragePaths.Add("sd card");
			StoragePaths.Add("storage card");
			StoragePaths.Add("scheda di memoria");
            DirectoryInfo di = new DirectoryInfo("\\");
            foreach(FileSystemInfo dro in di.GetFileSystemInfos())
            {
                // A root entry counts only if it has both the Directory and Temporary attributes
                // and its lowercased name is in the list. If several match, the last one wins.
                if(((dro.Attributes & (FileAttributes.Directory | FileAttributes.Temporary)) == (FileAttributes.Directory | FileAttributes.Temporary))
                    && StoragePaths.Contains(dro.Name.ToLower()))
                    storagePath = "\\" + dro.Name;
            }
        }

        public static string AppDirectory
        {
			get
			{
                return Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + "\\";
			}
        }

		public static string StoragePath
		{
            get
            {
                return storagePath;
            }
		}

		public static string FindDatabase(string folder, string subfolder, string DatabaseFileName)
		{
			if (File.Exists(AppDirectory+subfolder +"\\"+ DatabaseFileName))
			{
				return AppDirectory+subfolder +"\\";
			}
            // Searches in list order and returns the first folder that holds the file, ending in a
            // backslash. Returns "" if none does.
            for (int i = 0; i < StoragePaths.Count; i++)
			{	
				if (File.Exists(StoragePaths[i]+"\\"+folder +"\\"+ subfolder +"\\"+ DatabaseFileName))
				{
					return "\\" + StoragePaths[i] + "\\" + folder + "\\" + subfolder + "\\";
				}
			}
            return "";
		}
	}
}
