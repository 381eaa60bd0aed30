/*
 * Holds an AtalaImage together with the Matrix given at construction; neither can be replaced
 * afterwards, and both getters return the same references that were passed in.
 */
using System.Drawing.Drawing2D;

namespace Atalasoft.Imaging.Codec.Pdf {
    public class ExtractedImageInfo {
        AtalaImage m_image;
        Matrix m_trans;
        public ExtractedImageInfo(AtalaImage image, Matrix transformation) { m_image = image; m_trans = transformation; }
        public AtalaImage Image {
            get {
                return m_image;
            }
        }
        public Matrix Transformation {
            get {
                return m_trans;
            }
        }
    }
}
