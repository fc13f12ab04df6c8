using System;

namespace LorlaTra.CamData {

	public enum ServerType {
		VidZerver,
		ObjectVideo,
		AccessControl
	}

	public enum DeviceType {
		Camera,
		DoorReader
	}

	/// <summary>
	/// A camera's direction on a map: Up (north) for a fixed camera as placed, PTZ for a dome
	/// (the map control's direction constants NORTH = 0 ... PTZ = 8).
	/// </summary>
	public enum AngleOfView {
		Up = 0,
		PTZ = 8
	}

	/// <summary>
	/// Serializable, so the numeric value of each member may be stored; reordering or inserting
	/// members changes what stored values mean.
	/// </summary>
	[Serializable]
	public enum DoorReaderMode {
		Close,
		Extern_Close,
		Open,
		Extern_Open,
		Card,
		Access_Granted,
		Access_Granted_with_Threat,
		Access_Denied,
		Access_Denied_Unknown_Badge,
		Access_Button,
		Access_User,
		Access_Button_Denied,
		Access_Reset
	}

	[Serializable]
	public enum DoorReaderState {
		Online,
		Offline,
		NotAvailable
	}
}
