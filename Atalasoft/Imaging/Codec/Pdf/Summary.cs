/*
 * Summary holds no state; its only member is a parameterless constructor.
 */
namespace Atalasoft.Imaging.Codec.Pdf {
    public class Summary {
        public Summary() {
        }
    }
}
