/*
 * Decides for each FPGA image whether the controller needs it written, and copies the images that
 * do. Each check compares a bundled image byte for byte with its copy under FzRootDir\FPGA. The
 * controller type read from the arguments picks which images count: Fhv and FhvSdu on FHV7, and
 * Dio and Cam on any other type.
 */
using System.IO;

namespace ControllerUpdate
{
    /// <summary>
    /// The bundled images stand in ApplicationDir\Drivers\FPGA\&lt;Name&gt;.bin and are written to
    /// FzRootDir\FPGA\&lt;Name&gt;.bin, where the controller software loads them. FHV7 has its own
    /// two images; every other type has Dio and Cam.
    /// </summary>
    public static class FpgaManager
    {
        static string BundledImage(string name)
        {
            return Path.Combine(Common.ApplicationDir, "Drivers", "FPGA", name + ".bin");
        }

        static string WrittenImage(string name)
        {
            return Path.Combine(Common.FzRootDir, "FPGA", name + ".bin");
        }

        /// <summary>
        /// Example: on FH, with Dio.bin bundled and no FzRootDir\FPGA\Dio.bin, the type test is
        /// false == false, the file exists, and CompareFile is false because the copy is missing,
        /// so the result is true; Fhv.bin gives false == true and stays false.
        /// </summary>
        static bool NeedsUpdate(string name, bool isFhv)
        {
            return (Common.GetControllerType() == HARDTYPE.FHV7) == isFhv && File.Exists(BundledImage(name))
                && !FileManager.CompareFile(BundledImage(name), WrittenImage(name), true);
        }

        public static bool CheckDioFpgaUpdate()
        {
            return NeedsUpdate("Dio", false);
        }

        public static bool CheckCamFpgaUpdate()
        {
            return NeedsUpdate("Cam", false);
        }

        public static bool CheckFhvFpgaUpdate()
        {
            return NeedsUpdate("Fhv", true);
        }

        public static bool CheckFhvSduUpdate()
        {
            return NeedsUpdate("FhvSdu", true);
        }

        public static void UpdateFpga()
        {
            string[] names = { "Dio", "Cam", "Fhv", "FhvSdu" };
            // CopyFile's result is not used; an image whose write fails still differs from the
            // bundled one, so the checks report it again afterwards.
            bool[] checks = { CheckDioFpgaUpdate(), CheckCamFpgaUpdate(), CheckFhvFpgaUpdate(), CheckFhvSduUpdate() };
            for (int i = 0; i < names.Length; i++)
            {
                if (checks[i])
                {
                    FileManager.CopyFile(BundledImage(names[i]), WrittenImage(names[i]));
                }
            }
        }
    }
}
