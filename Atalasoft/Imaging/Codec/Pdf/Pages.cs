using System.IO;

namespace Atalasoft.Imaging.Codec.Pdf {
    /// <summary>
    /// Keeps the stream, password and flag it is opened with.
    /// </summary>
    public class Pages {
        protected Pages(Stream stream, string password, bool flag) { m_stream = stream; m_password = password; m_flag = flag; }
        public Stream Stream { get { return m_stream; } }
        public string Password { get { return m_password; } }
        public bool Flag { get { return m_flag; } }
        Stream m_stream;
        string m_password;
        bool m_flag;
    }
}
