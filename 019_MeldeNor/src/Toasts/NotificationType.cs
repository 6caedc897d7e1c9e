/*
 * Lists the kinds of toast notification, from bland to video.
 */
namespace MeldeNor.Toasts
{
    public enum NotificationType
    {
        Bland,
        Informative,
        Warning,
        Video
    }
}
