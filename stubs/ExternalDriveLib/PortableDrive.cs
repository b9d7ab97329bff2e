// Part of the ExternalDriveLib stand-in: a portable device, its folders and files, through the
// served package MediaDevices.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using ExternalDriveLib.interfaces;
using MediaDevices;

namespace ExternalDriveLib
{
    internal sealed class PortableDrive : IDrive, IDisposable
    {
        internal const string Scheme = "mtp://";
        private readonly MediaDevice _device;

        internal PortableDrive(MediaDevice device)
        {
            _device = device;
        }

        public string friendly_name { get { return _device.FriendlyName; } }
        public string root_name { get { return Scheme + friendly_name; } }
        public drive_type type { get { return drive_type.portable; } }

        public IFolder parse_folder(string path)
        {
            var devicePath = DevicePath(path);
            return Device.DirectoryExists(devicePath) ? new Folder(this, path, devicePath) : null;
        }

        internal IFile ParseFile(string path)
        {
            var devicePath = DevicePath(path);
            return Device.FileExists(devicePath) ? new DeviceFile(this, devicePath) : null;
        }

        internal void Upload(Stream source, string path)
        {
            Device.UploadFile(source, DevicePath(path));
        }

        public void Dispose()
        {
            _device.Dispose();
        }

        private MediaDevice Device
        {
            get
            {
                if (!_device.IsConnected) _device.Connect();
                return _device;
            }
        }

        // "mtp://Name/Phone/Documents" on the device is "\Phone\Documents".
        private string DevicePath(string path)
        {
            return "\\" + path.Substring(root_name.Length).Trim('/').Replace('/', '\\');
        }

        private sealed class Folder : IFolder
        {
            private readonly PortableDrive _drive;
            private readonly string _devicePath;

            internal Folder(PortableDrive drive, string path, string devicePath)
            {
                _drive = drive;
                full_path = path;
                _devicePath = devicePath;
            }

            public string full_path { get; }

            public IEnumerable<IFile> files
            {
                get { return _drive.Device.GetFiles(_devicePath).Select(f => (IFile)new DeviceFile(_drive, f)).ToList(); }
            }
        }

        private sealed class DeviceFile : IFile
        {
            private readonly PortableDrive _drive;
            private readonly string _devicePath;

            internal DeviceFile(PortableDrive drive, string devicePath)
            {
                _drive = drive;
                _devicePath = devicePath;
            }

            public string name { get { return _devicePath.Substring(_devicePath.LastIndexOf('\\') + 1); } }
            public long size { get { return (long)_drive.Device.GetFileInfo(_devicePath).Length; } }

            public void copy_sync(string dest_path, int max_retry)
            {
                using (var buffer = new MemoryStream())
                {
                    _drive.Device.DownloadFile(_devicePath, buffer);
                    buffer.Position = 0;
                    drive_root.inst.Write(buffer, dest_path, name);
                }
            }

            public void delete_sync()
            {
                _drive.Device.DeleteFile(_devicePath);
            }
        }
    }
}
