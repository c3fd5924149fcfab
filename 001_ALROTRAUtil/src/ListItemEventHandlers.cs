/*
 * Declares three event-handler delegate types, each taking a sender and its own matching EventArgs
 * type.
 */
namespace ALROTRA.Util
{
	public delegate void FormatDisplayValueEventHandler(object sender, FormatDisplayValueEventArgs e);

	public delegate void UnwrapListItemEventHandler(object sender, UnwrapListItemEventArgs e);

	public delegate void WrapListItemEventHandler(object sender, WrapListItemEventArgs e);
}
