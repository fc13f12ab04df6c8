/*
 * Declares Windows API calls that read the time zone settings and the local clock, with structs
 * laid out to match the records they fill. Call Initialize on the time zone struct before passing
 * it by reference, so both name arrays hold the 32 elements their marshalling declares.
 */
using System;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace LocalImageCreator
{
	[StandardModule()]
	internal sealed class TimeZone
	{
		/// <summary>
		/// The return value reports whether standard or daylight time is in effect.
		/// </summary>
		[DllImport("kernel32.dll", EntryPoint = "GetTimeZoneInformation", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
		public static extern int GetTimeZoneInformation(ref TIME_ZONE_INFORMATION lpTimeZoneInformation);
		public struct TIME_ZONE_INFORMATION
		{
			/// <summary>
			/// Minutes to add to local time to get UTC.
			/// </summary>
			public int Bias;
			/// <summary>
			/// VBFixedArray gives an upper bound of 31, which is 32 elements and matches SizeConst.
			/// </summary>
			[VBFixedArray(31)]
			[MarshalAs(UnmanagedType.ByValArray, SizeConst = 32)]
			public short[] StandardName;
			public SYSTEMTIME StandardDate;
			public int StandardBias;
			[VBFixedArray(31)]
			[MarshalAs(UnmanagedType.ByValArray, SizeConst = 32)]
			public short[] DaylightName;
			public SYSTEMTIME DaylightDate;
			public int DaylightBias;
			public void Initialize()
			{
				StandardName = new short[32];
				DaylightName = new short[32];
			}
		}
		[DllImport("kernel32", EntryPoint = "GetLocalTime", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
		public static extern void GetLocalTime(ref SYSTEMTIME lpSystemTime);
		/// <summary>
		/// Field order and 16-bit widths must stay as they are, because the native call writes the
		/// fields by position.
		/// </summary>
		public struct SYSTEMTIME
		{
			public short wYear;
			public short wMonth;
			public short wDayOfWeek;
			public short wDay;
			public short wHour;
			public short wMinute;
			public short wSecond;
			public short wMilliseconds;
		}
	}
}
