/*
 * Receives the ActiveX control's callbacks through the FenneTix._DSelvorixExtendedEvents interface
 * and hands each one to the owning AxSelvorixExtended wrapper. Every handler packs its arguments
 * into the matching event-argument object and calls the wrapper's Raise method, passing the
 * wrapper itself as sender.
 */
using System.Windows.Forms;
using AxHost = System.Windows.Forms.AxHost;
namespace AxFenneTix
{
	/// <summary>
	/// Wraps all control to control callbacks events from ActiveX controls
	/// that implement "FenneTix._DSelvorixExtendedEvents" events.
	/// </summary>
	public class AxSelvorixExtendedEventMulticaster : FenneTix._DSelvorixExtendedEvents
	{
		
		/// <summary>
		/// Set once by the constructor and used by every handler, so a null parent makes each
		/// callback throw.
		/// </summary>
		private AxSelvorixExtended parent;
		
		public AxSelvorixExtendedEventMulticaster(AxSelvorixExtended parent)
		{
			this.parent = parent;
		}

		/// <summary>
		/// Handlers are virtual, so a subclass can change how a callback is forwarded.
		/// </summary>
		public virtual void OnWhisperTextEvent(string textMsg, string iP, int port, 
			string userData)
		{
			_DSelvorixExtendedEvents_OnWhisperTextEventEvent e = new _DSelvorixExtendedEvents_OnWhisperTextEventEvent(textMsg, iP, port, userData);
			parent.RaiseOnOnWhisperTextEvent(parent, e);
		}
		

		public virtual void OnAddConferenceEvent(string iP, int port, string userData)
		{
			_DSelvorixExtendedEvents_OnAddConferenceEventEvent e = new _DSelvorixExtendedEvents_OnAddConferenceEventEvent(iP, port, userData);
			parent.RaiseOnOnAddConferenceEvent(parent, e);
		}
		

		public virtual void OnConnectionEvent(string iP, int port, string userData)
		{
			_DSelvorixExtendedEvents_OnConnectionEventEvent e = new _DSelvorixExtendedEvents_OnConnectionEventEvent(iP, port, userData);
			parent.RaiseOnOnConnectionEvent(parent, e);
		}
		

		public virtual void OnTextEvent(string textMsg, string iP, int port, string userData)
		{
			_DSelvorixExtendedEvents_OnTextEventEvent e = new _DSelvorixExtendedEvents_OnTextEventEvent(textMsg, iP, port, userData);
			parent.RaiseOnOnTextEvent(parent, e);
		}
		

		/// <summary>
		/// Unlike the other callbacks, this one carries no user data, only a numeric code with the
		/// address and port.
		/// </summary>
		public virtual void OnStatusEvent(int statusCode, string iP, int port)
		{
			_DSelvorixExtendedEvents_OnStatusEventEvent e = new _DSelvorixExtendedEvents_OnStatusEventEvent(statusCode, iP, port);
			parent.RaiseOnOnStatusEvent(parent, e);
		}
	}
}
