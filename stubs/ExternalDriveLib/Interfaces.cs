// Stand-in for ExternalDriveLib.interfaces (portable devices): the drive, folder and file
// members that 009_UIMobileSync and 062_ApiMobileSync call.
using System.Collections.Generic;

namespace ExternalDriveLib.interfaces
{
    // The stand-in lists portable devices only.
    public enum drive_type { portable }

    public static class drive_type_os
    {
        public static bool is_portable(drive_type type)
        {
            return type == drive_type.portable;
        }
    }

    public interface IDrive
    {
        string friendly_name { get; }
        string root_name { get; }
        drive_type type { get; }
        // A folder under root_name, or null where there is none.
        IFolder parse_folder(string path);
    }

    public interface IFolder
    {
        string full_path { get; }
        IEnumerable<IFile> files { get; }
    }

    public interface IFile
    {
        string name { get; }
        long size { get; }
        // Copies the file into the folder dest_path (on a device or on disk); one try is made.
        void copy_sync(string dest_path, int max_retry);
        void delete_sync();
    }
}
