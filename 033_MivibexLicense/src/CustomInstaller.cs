/*
 * Writes a plain-text report of this machine's name, IP-enabled network adapters, physical disk
 * serial numbers and processor details to a file beside the running executable, during setup. Each
 * section runs its own WMI query and writes tag-and-value lines, so a failure in one section is
 * caught there and later sections still run.
 */
using System;
using System.Windows.Forms;
using System.Configuration.Install;
using System.ComponentModel;
using System.Collections;
using System.IO;
using System.Management;

namespace Mivibex.License
{
	/// <summary>
	/// Marks the class so that installer tools pick it up and call Install during setup.
	/// </summary>
	[RunInstaller( true )]
	public class CustomInstaller : Installer
	{
		private String SYSINFOFILE = Application.StartupPath + "\\Zsysinfo.txt";
		/// <summary>
		/// Two tabs align the short tags, while the longer disk and processor level or revision
		/// tags use a single tab.
		/// </summary>
		private const String TAB = "\t\t";

		public CustomInstaller()
		{
		}
		
		public override void Install( IDictionary savedState )
		{
			try
			{
				// Passing false overwrites any report left by an earlier install.
				StreamWriter sw = new StreamWriter( SYSINFOFILE, false);
				sw.WriteLine( "# System Information File");
				sw.WriteLine( "#" );
				sw.WriteLine( "# File Creation Date - " + DateTime.UtcNow );
				sw.WriteLine( "#" );

				ManagementObjectSearcher searcher = new ManagementObjectSearcher("select * from win32_computersystem" );
				try
				{
					foreach (ManagementObject temp in searcher.Get())
					{
						sw.WriteLine( "[System Name]" + TAB + temp["Name"] );
				 	}
				}
				catch
				{
					sw.WriteLine( "[System Name]" + TAB + "None" );
				}

			 	searcher = new ManagementObjectSearcher("select * from win32_networkadapterconfiguration where ipenabled = true" );
				try
				{
					foreach (ManagementObject temp in searcher.Get())
					{
						ManagementObjectSearcher macSearch = new ManagementObjectSearcher("select * from Win32_NetworkAdapter" );
						foreach(ManagementObject mac in macSearch.Get())
						{
							// Each adapter configuration is matched to its adapter by MAC string,
							// so one configuration may write several blocks. A configuration with
							// no MAC throws here, and the catch below writes a "None" line.
							if( temp["MacAddress"].Equals(mac["MACAddress"]) )
							{
								sw.WriteLine( "[MacAddress]" + TAB + mac["MacAddress"] );
								sw.WriteLine( "[AdapterType]" + TAB + mac["AdapterType"] );
								sw.WriteLine( "[Caption]" + TAB + mac["Caption"] );
							}
						}
					}
				}
				catch( Exception )
				{
					sw.WriteLine( "[MacAddress]" + TAB + "None" );
				}


				searcher = new ManagementObjectSearcher("SELECT * FROM Win32_PhysicalMedia");
				try
				{
					foreach( ManagementObject temp in searcher.Get() )
					{
						// A disk with no readable serial still gets a line, so the count of disks
						// stays visible.
						if( temp["SerialNumber"] == null )
						{
							sw.WriteLine( "[Disk Serial Number]" + "\t" + "None");
						}
						else
						{
							sw.WriteLine( "[Disk Serial Number]" + "\t" + temp["SerialNumber"] );
						}
					}
				}
				catch( ManagementException )
				{
					sw.WriteLine( "[Disk Serial Number]" + "\t" + "None");
				}


				searcher = new ManagementObjectSearcher("SELECT * FROM Win32_Processor");
				try
				{
					foreach ( ManagementObject temp in searcher.Get() )
					{
						if( temp["ProcessorId"] == null )
						{
							sw.WriteLine( "[Processor Id]" + TAB + "None" );
						}
						else
						{
							sw.WriteLine( "[Processor Id]" + TAB + temp["ProcessorId"] );
						}
						// A null Level or Revision concatenates as an empty value rather than
						// failing.
						sw.WriteLine( "[Processor Level]" + "\t" + temp["Level"] );
						sw.WriteLine( "[Processor Revision]" + "\t" + temp["Revision"] );
					}
				}
				catch( Exception )
				{
				}

				// Closing flushes the buffered lines to disk.
				sw.Close();
			}
			catch( ArgumentException )
			{
			}

		}
	}
}
