/*
 * Groups the Direction command codes in an abstract class, so callers reach them as
 * PTZConsts.Direction without creating an instance.
 */
namespace SELRABEX.Interfaces
{
	public abstract class PTZConsts
	{
		public enum Direction
		{
            LEFT = 0,
            RIGHT = 1,
            UP = 2,
            DOWN = 3,
            IN = 4,
            OUT = 5,
            OPEN = 6,
            CLOSE = 7,
            NEAR = 8,
            FAR = 9,
            PRESET = 10,
            SET_PRESET = 11,
            AUTO_IRIS = 12,
            AUTO_FOCUS = 13,
            AUX_ON = 14,
            AUX_OFF = 15,
			/// <summary>
			/// UNDEFINED takes the last value, 16.
			/// </summary>
			UNDEFINED = 16
		}
	}
}
