// Stand-in for ExternalDriveLib.drive_root (portable devices): the connected portable devices,
// handed on to the served package MediaDevices under Windows; elsewhere no device is found.
// A device path is root_name ("mtp://" and the device's friendly name) followed by the folders
// on the device, e.g. "mtp://Scanner 1/Phone/Documents/SQLite". Other paths are files on disk.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using ExternalDriveLib.interfaces;
using MediaDevices;

namespace ExternalDriveLib
{
    public sealed class drive_root
    {
        private readonly Dictionary<string, PortableDrive> _drives = new Dictionary<string, PortableDrive>();

        public static drive_root inst { get; } = new drive_root();

        // Held for the callers; the stand-in opens no Windows dialog that it would close.
        public bool auto_close_win_dialogs { get; set; }

        public IReadOnlyList<IDrive> drives
        {
            get
            {
                lock (_drives)
                {
                    var devices = Environment.OSVersion.Platform == PlatformID.Win32NT ? MediaDevice.GetDevices().ToList() : new List<MediaDevice>();
                    foreach (var gone in _drives.Keys.Except(devices.Select(d => d.DeviceId)).ToList())
                    {
                        _drives[gone].Dispose();
                        _drives.Remove(gone);
                    }
                    foreach (var device in devices.Where(d => !_drives.ContainsKey(d.DeviceId)))
                        _drives.Add(device.DeviceId, new PortableDrive(device));
                    return _drives.Values.ToList<IDrive>();
                }
            }
        }

        // A file on a device or on disk, or null where there is none.
        public IFile parse_file(string path)
        {
            var drive = DriveOf(path);
            if (drive != null) return drive.ParseFile(path);
            return File.Exists(path) ? new LocalFile(path) : null;
        }

        public IFolder try_parse_folder(string path)
        {
            var drive = DriveOf(path);
            return drive == null ? null : drive.parse_folder(path);
        }

        internal PortableDrive DriveOf(string path)
        {
            if (path == null || !path.StartsWith(PortableDrive.Scheme, StringComparison.Ordinal)) return null;
            return drives.Cast<PortableDrive>().FirstOrDefault(d => path == d.root_name || path.StartsWith(d.root_name + "/", StringComparison.Ordinal));
        }

        // Writes source into the folder destPath, on a device or on disk, under the given name.
        internal void Write(Stream source, string destPath, string name)
        {
            var drive = DriveOf(destPath);
            if (drive != null)
            {
                drive.Upload(source, destPath + "/" + name);
                return;
            }
            using (var target = File.Create(Path.Combine(destPath, name)))
                source.CopyTo(target);
        }
    }

    internal sealed class LocalFile : IFile
    {
        private readonly string _path;

        internal LocalFile(string path)
        {
            _path = path;
        }

        public string name { get { return Path.GetFileName(_path); } }
        public long size { get { return new FileInfo(_path).Length; } }

        public void copy_sync(string dest_path, int max_retry)
        {
            using (var source = File.OpenRead(_path))
                drive_root.inst.Write(source, dest_path, name);
        }

        public void delete_sync()
        {
            File.Delete(_path);
        }
    }
}
