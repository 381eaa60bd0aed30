/*
 * Declares an empty image information class with no members or state.
 */
namespace Atalasoft.Imaging {
    public class ImageInfo {
    }
}
