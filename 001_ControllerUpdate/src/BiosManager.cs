using System.IO;

namespace ControllerUpdate
{
    /// <summary>
    /// The bundled image ApplicationDir\Drivers\BIOS\BIOS.bin is recorded in FzRootDir\BIOS once
    /// written, so the next run finds the BIOS current.
    /// </summary>
    public static class BiosManager
    {
        static string BundledImage
        {
            get { return Path.Combine(Common.ApplicationDir, "Drivers", "BIOS", "BIOS.bin"); }
        }

        static string RecordedImage
        {
            get { return Path.Combine(Common.FzRootDir, "BIOS", "BIOS.bin"); }
        }

        public static bool CheckBios()
        {
            return File.Exists(BundledImage) && !FileManager.CompareFile(BundledImage, RecordedImage, true);
        }

        public static void UpdateBios()
        {
            string tool = Path.Combine(Common.ApplicationDir, "Drivers", "BIOS", "BiosUpdate.exe");
            OSManager.CommandExecute(string.Format("{0} \"{1}\"", tool, BundledImage));
            FileManager.CopyFile(BundledImage, RecordedImage);
        }
    }
}
