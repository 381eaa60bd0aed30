/*
 * Declares an empty image class with no members or state.
 */
namespace Atalasoft.Imaging {
    public class AtalaImage {
    }
}
