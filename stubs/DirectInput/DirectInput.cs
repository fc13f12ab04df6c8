// DirectInput: a stand-in for the Managed DirectX DirectInput members that 037's TridentJoystick calls
// (a joystick is a device, and Managed DirectX is not to be had here). The attached game controllers
// are the SimulatedJoystick objects in Manager.Joysticks, which a test or the example adds and moves.
// A device reads its joystick's raw axes (0..65535, centre 32767) and scales them to the range set with
// Properties.SetRange; Poll and CurrentJoystickState throw NotAcquiredException until Acquire, and
// InputLostException once the joystick is unplugged.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Microsoft.DirectX.DirectInput
{
    public enum DeviceClass { All = 0, Other = 1, Pointer = 2, Keyboard = 3, GameControl = 4 }

    [Flags]
    public enum EnumDevicesFlags { AllDevices = 0, AttachedOnly = 1 }

    [Flags]
    public enum CooperativeLevelFlags { Exclusive = 1, NonExclusive = 2, Foreground = 4, Background = 8 }

    [Flags]
    public enum DeviceObjectTypeFlags { RelativeAxis = 1, AbsoluteAxis = 2, Axis = 3, PushButton = 4, ToggleButton = 8, Button = 12 }

    public enum ParameterHow { Device = 0, ByOffset = 1, ById = 2 }

    public enum DeviceDataFormat { Keyboard, Mouse, Joystick }

    /// <summary>A game controller that counts as attached while it is in Manager.Joysticks.</summary>
    public class SimulatedJoystick
    {
        public const int MaxAxis = 65535;
        public readonly Guid InstanceGuid = Guid.NewGuid();
        public int X = MaxAxis / 2, Y = MaxAxis / 2, Z = MaxAxis / 2;
        /// <summary>One byte a button, 0x80 while it is pressed.</summary>
        public readonly byte[] Buttons = new byte[32];
        public bool Unplugged;
    }

    public static class Manager
    {
        public static readonly List<SimulatedJoystick> Joysticks = new List<SimulatedJoystick>();

        public static DeviceList GetDevices(DeviceClass deviceClass, EnumDevicesFlags flags)
        {
            IEnumerable<SimulatedJoystick> found = deviceClass == DeviceClass.GameControl || deviceClass == DeviceClass.All ? Joysticks : Enumerable.Empty<SimulatedJoystick>();
            if ((flags & EnumDevicesFlags.AttachedOnly) != 0) found = found.Where(j => !j.Unplugged);
            return new DeviceList(found.Select(j => new DeviceInstance(j.InstanceGuid)).ToList());
        }
    }

    public class DeviceList : IEnumerable
    {
        private readonly List<DeviceInstance> items;
        internal DeviceList(List<DeviceInstance> items) { this.items = items; }
        public int Count => items.Count;
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }

    public struct DeviceInstance
    {
        public DeviceInstance(Guid instanceGuid) { InstanceGuid = instanceGuid; }
        public Guid InstanceGuid { get; }
    }

    public struct DeviceObjectInstance
    {
        public DeviceObjectInstance(int objectId) { ObjectId = objectId; }
        /// <summary>The object's type flags in the low byte and its instance number above.</summary>
        public int ObjectId { get; }
    }

    public struct InputRange
    {
        public InputRange(int min, int max) { Min = min; Max = max; }
        public int Min;
        public int Max;
    }

    public struct JoystickState
    {
        private byte[] buttons;
        internal JoystickState(int x, int y, int z, byte[] buttons) { X = x; Y = y; Z = z; this.buttons = buttons; }
        public int X { get; }
        public int Y { get; }
        public int Z { get; }
        public byte[] GetButtons() => (byte[])buttons.Clone();
    }

    public class InputException : Exception
    {
        public InputException(string message) : base(message) { }
    }

    public class NotAcquiredException : InputException
    {
        public NotAcquiredException() : base("The device is not acquired.") { }
    }

    public class InputLostException : InputException
    {
        public InputLostException() : base("Access to the device has been lost.") { }
    }

    public class DeviceProperties
    {
        internal readonly Dictionary<int, InputRange> Ranges = new Dictionary<int, InputRange>();

        public void SetRange(ParameterHow how, int obj, InputRange range)
        {
            if (how != ParameterHow.ById) throw new InputException("Only ranges set by object id are supported.");
            Ranges[obj] = range;
        }
    }

    public class Device
    {
        private const int AxisX = 0x002, AxisY = 0x102, AxisZ = 0x202;
        private readonly SimulatedJoystick joystick;
        private bool acquired;

        public Device(Guid instanceGuid)
        {
            joystick = Manager.Joysticks.FirstOrDefault(j => j.InstanceGuid == instanceGuid);
            if (joystick == null) throw new InputException("No device " + instanceGuid);
        }

        public DeviceProperties Properties { get; } = new DeviceProperties();

        /// <summary>The X, Y and Z axes, then one push button per entry of the joystick's Buttons.</summary>
        public IEnumerable Objects =>
            new[] { AxisX, AxisY, AxisZ }.Concat(Enumerable.Range(0, joystick.Buttons.Length).Select(i => (int)DeviceObjectTypeFlags.PushButton | (i << 8)))
                .Select(id => new DeviceObjectInstance(id)).ToList();

        public void SetDataFormat(DeviceDataFormat format) { }

        public void SetCooperativeLevel(IntPtr window, CooperativeLevelFlags flags) { }

        public void Acquire()
        {
            if (joystick.Unplugged) throw new InputException("The device is not attached.");
            acquired = true;
        }

        public void Poll()
        {
            if (joystick.Unplugged) { acquired = false; throw new InputLostException(); }
            if (!acquired) throw new NotAcquiredException();
        }

        public JoystickState CurrentJoystickState
        {
            get
            {
                Poll();
                return new JoystickState(Scale(AxisX, joystick.X), Scale(AxisY, joystick.Y), Scale(AxisZ, joystick.Z), joystick.Buttons);
            }
        }

        private int Scale(int axis, int raw)
        {
            if (!Properties.Ranges.TryGetValue(axis, out InputRange r)) return raw;
            return r.Min + (int)Math.Round((double)raw * (r.Max - r.Min) / SimulatedJoystick.MaxAxis);
        }
    }
}
