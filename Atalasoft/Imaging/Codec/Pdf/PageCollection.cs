/*
 * Opens a Pages collection from a stream and password, and adds a way to run finalization on
 * demand.
 */
using System;
using System.Reflection;

namespace Atalasoft.Imaging.Codec.Pdf {
    public class PageCollection:Pages {
        public PageCollection(System.IO.Stream stream,string password):base(stream,password,true) {
        }
        public void FinalizeNow() {
            // Suppressing first stops the garbage collector from running the finalizer a second
            // time after the manual call below.
            GC.SuppressFinalize(this);
            // Reflection fetches Object.Finalize, and Invoke dispatches virtually, so the most
            // derived override on this instance is what runs.
            typeof(object).GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(this, null);
        }
    }
}
