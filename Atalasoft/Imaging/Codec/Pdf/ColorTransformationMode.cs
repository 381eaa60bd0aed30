/*
 * Enum for color transformation whose only member, HighSpeed, is zero and therefore its default.
 */
namespace Atalasoft.Imaging.Codec.Pdf {
    public enum ColorTransformationMode {
        HighSpeed
    }
}
