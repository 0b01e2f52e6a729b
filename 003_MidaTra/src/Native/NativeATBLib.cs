/*
 * Loads atb.dll from the current working directory, looks up its exported Open function and calls
 * it through a delegate so the native code fills in the manager that LoadATB returns. The library
 * handle stays in a field so UnLoad or Dispose can free it later, after LoadATB has run.
 */
#nullable enable

using System;
using System.Runtime.InteropServices;
using ATBLib;
using log4net;
using System.IO;

namespace MidaTra.Native
{
    public class NativeATBLib: IATBLib, IDisposable
    {
        private static readonly ILog log = LogManager.GetLogger(typeof(NativeATBLib));
        // Подключаем библиотеку
        private IntPtr ATBHandle;
        private bool disposed = false;

        /// <summary>
        /// Shape the exported Open function is marshalled to; the manager is passed by reference so
        /// native code can write it.
        /// </summary>
        private delegate void OpenATBT(ref IATBManager man);

        public IATBManager LoadATB()
        {
            IATBManager? manager = null;


            // Подключаем библиотеку
            string lib = Path.Combine(Directory.GetCurrentDirectory(), "atb.dll");
            // The path depends on where the process was started, not on the executable's folder.
            ATBHandle = NativeMethods.LoadLibrary(lib);
            //когда IntPtr равен нулю, то примерно аналогично null
            if (ATBHandle == IntPtr.Zero)
            {
                throw new Exception($"Cannot load {lib}");
            }

            IntPtr func = NativeMethods.GetProcAddress(ATBHandle, "Open");
            if (func == IntPtr.Zero)
            {
                throw new Exception($"Entry point not found in {lib}");
            }
            OpenATBT? open = Marshal.GetDelegateForFunctionPointer(func, typeof(OpenATBT)) as OpenATBT;
            open(ref manager);
            return manager;
        }


        public void UnLoad()
        {
            if (ATBHandle != IntPtr.Zero)
            {
                NativeMethods.FreeLibrary(ATBHandle);
                // Resetting to zero makes a repeated UnLoad or Dispose do nothing.
                ATBHandle = IntPtr.Zero;
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (!disposed)
            {
                // The library is freed only on the disposing path.
                if (disposing)
                {
                    UnLoad();
                }
                disposed = true;
            }
        }
    }
}
