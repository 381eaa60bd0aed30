/*
 * PdfSearchResults owns a native search handle that is released through
 * PdfTextExtractUnsafeMethods.DestroySearchResults. PdfTextFont is a fixed record of a font name
 * with ascent and descent values. Internal constructors are the only way to create either type.
 */
using System;
using System.Reflection;
using System.Runtime.InteropServices;

namespace Atalasoft.Pdf.TextExtract
{
    public class PdfSearchResults : IDisposable
    {
        private IntPtr m_handle;
        private bool m_foundOne;
        private bool m_disposed;

        #region IDisposable Members

        /// <summary>
        /// m_disposed is set before the native release, so the handle is destroyed only on the
        /// first call. The disposing argument is never read, so both paths do the same work.
        /// </summary>
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (!m_disposed)
            {
                m_disposed = true;
                PdfTextExtractUnsafeMethods.DestroySearchResults(m_handle);
            }
        }

        public void Dispose()
        {
            Dispose(true);
            // Once the handle has been released, finalization is suppressed; Dispose can safely be
            // called any number of times.
            GC.SuppressFinalize(this);
        }

        #endregion

        /// <summary>
        /// Takes ownership of h, which Dispose later passes to DestroySearchResults.
        /// </summary>
        internal PdfSearchResults(IntPtr h) 
        { 
            m_handle = h;
            m_foundOne = false;
            m_disposed = false;
        }

        public void FinalizeNow()
        {
            // Suppression comes first so the collector does not finalize again; the virtual
            // dispatch through Invoke then runs the most derived Finalize.
            GC.SuppressFinalize(this);
            typeof(object).GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(this, null);
        }
    }

    /// <summary>
    /// All values are set once by the internal constructor and exposed read-only.
    /// </summary>
    public class PdfTextFont
    {
        private string m_name;
        private int m_ascent, m_descent;

        public string Name { get { return m_name; } }
        public int Ascent { get { return m_ascent; } }
        public int Descent { get { return m_descent; } }
        internal PdfTextFont(string name, int ascent, int descent) { m_name = name; m_ascent = ascent; m_descent = descent; }
    }
}
