/*
 * Handler extending the base callbacks with delivery of string data.
 */
namespace CFtpLibrary2.SSHC {
	internal interface IStringHandler : IHandlerBase {
		void OnString(string data);
	}
}
