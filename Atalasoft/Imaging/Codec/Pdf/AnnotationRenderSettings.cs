/*
 * Enum for annotation rendering whose only member, RenderAll, is zero and therefore its default.
 */
namespace Atalasoft.Imaging.Codec.Pdf {
    public enum AnnotationRenderSettings {
        RenderAll
    }
}
