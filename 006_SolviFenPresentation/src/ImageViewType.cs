/*
 * Three image view kinds, numbered 0 to 2 in declaration order.
 */
namespace SolviFen.Presentation {
    public enum ImageViewType {
        BASEIMAGEVIEW,
        FAXIMAGEVIEW,
        OVERLAYIMAGEVIEW,
    }
}
