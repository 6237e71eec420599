using CFtpLibrary2.Core;

namespace CFtpLibrary2.Core
{
    /// <summary>
    /// Carries only a bool, with no sender or event args, unlike the handlers below.
    /// </summary>
    public delegate void ThreadClosed(bool Choose);
    public delegate void StateChangedEventHandler(object sender, CFtpStateChangedEventArgs e);
    public delegate void ResponseReceivedEventHandler(object sender, CFtpResponseEventargs e);
    public delegate void ListingCompleteEventHandler(object sender, CFtpListingCompleteEventArgs e);

}
