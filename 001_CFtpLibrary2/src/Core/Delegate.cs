/*
 * Declares the callback signatures the FTP layer raises: most pass a sender plus a
 * library-specific event-args object, while ThreadClosed carries only a bool.
 */
using CFtpLibrary2.Core;

namespace CFtpLibrary2.Core
{
    public delegate void ThreadClosed(bool Choose);
    public delegate void StateChangedEventHandler(object sender, CFtpStateChangedEventArgs e);
    public delegate void ResponseReceivedEventHandler(object sender, CFtpResponseEventargs e);
    public delegate void ListingCompleteEventHandler(object sender, CFtpListingCompleteEventArgs e);
    public delegate void ErrorOccuredEventHandler(object sender, CFtpErrorOccuredEventArgs e);
    public delegate void CommandSentEventHandler(object sender, CFtpCommandEventargs e);
    public delegate void FileTransferProgressEventEventHandler(object sender, CFtpFileTransferProgressEventArgs e);
    public delegate void AddFileToQueueEventHandler(object sender, CFtpAddFileToQueueEventArgs e);
    /// <summary>
    /// Unlike the other handlers, this passes a plain string message instead of an event-args
    /// object.
    /// </summary>
    public delegate void GettingListEventHandler(object sender, string Message);

}
