using Atalasoft;
using Atalasoft.Imaging;
using Atalasoft.Imaging.Codec.Pdf;


namespace Atalasoft.Imaging.Codec.Pdf {
    /// <summary>
    /// Holds no data; constructing it has no side effects.
    /// </summary>
    public class Summary {
        public Summary() {
        }
    }
}
