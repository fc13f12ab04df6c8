/*
 * Declares an empty public class holding no members or state.
 */
namespace SELRABEX.Interfaces
{
	public class VOID
	{
	}
}
