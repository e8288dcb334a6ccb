/*
 * Wraps a native character object through a handle that the constructor creates and that Dispose
 * or the finalizer destroys once. Its methods show or hide items by id or group, remove items,
 * force an update, and load or save state through an XML file path, each forwarding the handle to
 * the native side.
 */
using System;

namespace PelreNex.SDK
{
    public class LCharacter : ILObject, IDisposable
    {
        private IntPtr _handle;

        public LCharacter()
        {
            _handle = NativeMethods.CharacterCreate();
        }

        ~LCharacter()
        {
            Dispose(false);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            // The zero check and the reset mean that a second dispose, or the finalizer after a
            // missed Dispose, never destroys the handle twice.
            if (_handle != IntPtr.Zero)
            {
                NativeMethods.CharacterDestroy(_handle);
                _handle = IntPtr.Zero;
            }
        }

        public void ShowItem(string idOrGroup, bool show)
        {
            // The bool is sent as 1 for true and 0 for false.
            NativeMethods.CharacterShowItem(_handle, idOrGroup, show ? 1 : 0);
        }

        public void Remove(string id)
        {
            NativeMethods.CharacterRemove(_handle, id);
        }

        public void ForceUpdate()
        {
            NativeMethods.CharacterForceUpdate(_handle);
        }

        public void LoadFromXMLFile(string filePath)
        {
            NativeMethods.CharacterLoadFromXml(_handle, filePath);
        }

        public void SaveToXMLFile(string filePath)
        {
            NativeMethods.CharacterSaveToXml(_handle, filePath);
        }

        public IntPtr Handle
        {
            get { return _handle; }
        }
    }
}
