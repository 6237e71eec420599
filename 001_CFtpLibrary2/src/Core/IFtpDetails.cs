namespace CFtpLibrary2.Core
{
    /// <summary>
    /// The site an IFtp connects to.
    /// </summary>
    public interface IFtpDetails
    {
        string Host { get; }
        string Startup { get; }
    }
}
