using System;
using System.IO;
using System.Linq;

namespace ControllerUpdate
{
    public static class FileManager
    {
        /// <summary>
        /// Overwrites dest and creates its folder; a failure gives false instead of an exception.
        /// </summary>
        public static bool CopyFile(string src, string dest)
        {
            try
            {
                Directory.CreateDirectory(Path.GetDirectoryName(dest));
                File.Copy(src, dest, true);
            }
            catch (Exception)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// True when both files exist and are equal: byte for byte when compareContents is set,
        /// else in length.
        /// </summary>
        public static bool CompareFile(string file1, string file2, bool compareContents)
        {
            if (!File.Exists(file1) || !File.Exists(file2))
            {
                return false;
            }
            if (!compareContents)
            {
                return new FileInfo(file1).Length == new FileInfo(file2).Length;
            }
            return File.ReadAllBytes(file1).SequenceEqual(File.ReadAllBytes(file2));
        }
    }
}
