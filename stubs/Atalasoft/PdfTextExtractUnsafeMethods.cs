// Stands in for the native text-extract library's call that destroys a search-results handle.
using System;
using System.Runtime.InteropServices;

namespace Atalasoft.Pdf.TextExtract {
    internal static class PdfTextExtractUnsafeMethods {
        internal static void DestroySearchResults(IntPtr handle) {
            if (handle != IntPtr.Zero) Marshal.FreeHGlobal(handle);
        }
    }
}
