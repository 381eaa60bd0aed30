/*
 * Groups rendering options in two classes. ColorRenderSettings holds a background color and a
 * color transformation mode, and both can be changed. RenderSettings holds the annotation mode,
 * which can be changed, plus read-only font substitution and color settings references.
 */
using System.Drawing;

namespace Atalasoft.Imaging.Codec.Pdf {
    public class ColorRenderSettings {
        /// <summary>
        /// The defaults are a white background and HighSpeed transformation.
        /// </summary>
        public ColorRenderSettings() {
            m_back = Color.White;
            m_rm = ColorTransformationMode.HighSpeed;
        }
        public Color BackColor { get { return m_back; } set { m_back = value; } }
        public ColorTransformationMode RenderMode { get { return m_rm; } set { m_rm = value; } }
        Color m_back;
        ColorTransformationMode m_rm;
    }
    public class RenderSettings {
        /// <summary>
        /// Annotations default to RenderAll. The constructor sets FontSubstitutionMap and
        /// ColorSettings to null, and neither has a setter, so code that reads them must handle
        /// null.
        /// </summary>
        public RenderSettings() {
            m_anns = AnnotationRenderSettings.RenderAll;
            m_fsm = null;
            m_crs = null;
        }
        public AnnotationRenderSettings AnnotationSettings { get { return m_anns; } set { m_anns = value; } }
        public FontSubstitutionMap FontSubstitutionMap { get { return m_fsm; } }
        public ColorRenderSettings ColorSettings { get { return m_crs; } }
        AnnotationRenderSettings m_anns;
        FontSubstitutionMap m_fsm;
        ColorRenderSettings m_crs;
    }
}
