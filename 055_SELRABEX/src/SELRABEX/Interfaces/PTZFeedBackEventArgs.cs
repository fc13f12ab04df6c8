/*
 * Declares an empty public class with no fields or behaviour.
 */
namespace SELRABEX.Interfaces
{
	public class PTZFeedBackEventArgs
	{
	}
}
