/*
 * Wraps the first attached DirectInput game controller in a Windows Forms control and turns
 * timer-driven polling into three events: stick movement, handle rotation and button presses.
 * InitJoystick must run first to pick the device and set its data format, cooperative level and
 * axis range. STARTPOLLINGJOYSTICK then lets the timer call PollJoystickForData on each tick. Each
 * poll reads one state snapshot into a static field shared by all instances, then runs the button,
 * X/Y and Z checks in separate try blocks so a failure in one does not skip the others. Errors go
 * to a size-capped log file in a logs folder under the application's startup path.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;

namespace TridentJoystickCtrl
{
    /// <summary>
    /// A System.Windows.Forms.UserControl that wraps a single DirectInput joystick, polls it on a timer
    /// and raises events when the joystick is moved, rotated or one of its buttons is clicked.
    /// </summary>
    public class TridentJoystick : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Declare Delegate type.
        /// </summary>
        public delegate void JoystickMovedHandler(int xVal, int yVal);
        public delegate void JoystickRotatedHandler(int zVal);
        public delegate void JoystickButtonClickedHandler(int buttonVal);

        //defining the valid range for the X,Y , Z axis
        private const int kMIN_X_VAL = 45;
        /// <summary>
        /// Dead zones around the centre value 50: X and Y count as deflected outside 45..55 and Z
        /// outside 40..60. These values suit the 0..100 axis range that InitJoystick sets when
        /// called with MinRange 0 and MaxRange 0.
        /// </summary>
        private const int kMAX_X_VAL = 55;
        private const int kMIN_Y_VAL = 45;
        private const int kMAX_Y_VAL = 55;
        private const int kMIN_Z_VAL = 40;
        private const int kMAX_Z_VAL = 60;
        private const int kX_ORIGIN_VAL = 50;
        private const int kY_ORIGIN_VAL = 50;
        /// <summary>
        /// Minimum change, in axis units, that both X and Y must make from the last reported
        /// position before that change alone raises a moved event; from (50,50), a reading of
        /// (53,47) qualifies but (52,47) does not.
        /// </summary>
        private const int kNOISE_FILTER = 3;

        //reference to the current (latest polled) joystick-state
        public static Microsoft.DirectX.DirectInput.JoystickState state;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.Windows.Forms.Timer Timer_JoystickPoll;

        private System.ComponentModel.IContainer components;
        private int xVal;
        private int yVal;
        private int zVal;

        /// <summary>
        /// Stays null until InitJoystick finds a device; PollJoystickForData does nothing while it
        /// is null.
        /// </summary>
        private Microsoft.DirectX.DirectInput.Device Joystick = null;
        private System.Windows.Forms.Label lblX;
        private System.Windows.Forms.Label lblY;
        private System.Windows.Forms.Label lblZ;
        private System.Windows.Forms.Label lblBtn;
        private bool bRaiseJoystickMovedEvent = false;
        /// <summary>
        /// True when the previous poll saw no button down; a click is reported only on that
        /// transition, so holding a button raises one event rather than one per tick.
        /// </summary>
        private bool mPrevBtnReleased;
        private bool mSomeBtnPressed;
        /// <summary>
        /// Position sent with the last moved event, not the last poll; both start at 0, so a first
        /// reading such as (50,51) already differs by at least 3 on each axis and raises the event.
        /// </summary>
        private int mPrevXVal;
        private int mPrevYVal;

        //button states of the latest polled joystick-state
        private byte[] mButtons;

        [System.ComponentModel.CategoryAttribute("Custom"),
        System.ComponentModel.Description("Raised when the joystick is moved (when x,y-axis values are more than 10 points away from centre")]
        public event JoystickMovedHandler JOYSTICKMOVED;
        /// <summary>
        /// Called from the timer tick, so handlers run on the UI thread; the null check skips the
        /// call when nothing is subscribed.
        /// </summary>
        protected virtual void OnJoystickMoved(int xVal, int yVal)
        {
            if (JOYSTICKMOVED != null)
                this.JOYSTICKMOVED(xVal, yVal);
        }

        [System.ComponentModel.CategoryAttribute("Custom"),
        System.ComponentModel.Description("Raised when the joystick handle is rotated (when x,y-axis values are more than 10 points away from centre")]
        public event JoystickRotatedHandler JOYSTICKROTATED;
        /// <summary>
        /// zVal is the raw Z reading, passed only while it lies outside 40..60.
        /// </summary>
        protected virtual void OnJoystickRotated(int zVal)
        {
            if (JOYSTICKROTATED != null)
                this.JOYSTICKROTATED(zVal);
        }

        [System.ComponentModel.CategoryAttribute("Custom"),
        System.ComponentModel.Description("Raised when the joystick button is clicked (values 1-12)")]
        public event JoystickButtonClickedHandler JOYSTICKBUTTONCLICKED;
        /// <summary>
        /// buttonVal is the 1-based index of the lowest pressed button found in the scan.
        /// </summary>
        protected virtual void OnJoystickButtonClicked(int buttonVal)
        {
            if (JOYSTICKBUTTONCLICKED != null)
                this.JOYSTICKBUTTONCLICKED(buttonVal);
        }

        /// <summary>
        /// Creates a new control that is not yet associated with any joystick device;
        /// call InitJoystick to attach it to one.
        /// </summary>
        public TridentJoystick()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Disposing the container also disposes the poll timer, which InitializeComponent
            // created inside it.
            if (disposing && components != null) components.Dispose();
            base.Dispose(disposing);
        }

        #region Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.Timer_JoystickPoll = new System.Windows.Forms.Timer(this.components);
            this.lblX = new System.Windows.Forms.Label();
            this.lblY = new System.Windows.Forms.Label();
            this.lblZ = new System.Windows.Forms.Label();
            this.lblBtn = new System.Windows.Forms.Label();
            this.SuspendLayout();
            //
            // Timer_JoystickPoll
            //
            this.Timer_JoystickPoll.Tick += new System.EventHandler(this.Timer_JoystickPoll_Tick);
            //
            // lblX
            //
            this.lblX.Location = new System.Drawing.Point(10, 4);
            this.lblX.Name = "lblX";
            this.lblX.Size = new System.Drawing.Size(84, 15);
            this.lblX.TabIndex = 0;
            //
            // lblY
            //
            this.lblY.Location = new System.Drawing.Point(10, 25);
            this.lblY.Name = "lblY";
            this.lblY.Size = new System.Drawing.Size(84, 16);
            this.lblY.TabIndex = 1;
            //
            // lblZ
            //
            this.lblZ.Location = new System.Drawing.Point(10, 42);
            this.lblZ.Name = "lblZ";
            this.lblZ.Size = new System.Drawing.Size(84, 16);
            this.lblZ.TabIndex = 2;
            //
            // lblBtn
            //
            this.lblBtn.Location = new System.Drawing.Point(11, 67);
            this.lblBtn.Name = "lblBtn";
            this.lblBtn.Size = new System.Drawing.Size(84, 15);
            this.lblBtn.TabIndex = 3;
            //
            // TridentJoystick
            //
            this.BackColor = System.Drawing.Color.Silver;
            this.Controls.Add(this.lblBtn);
            this.Controls.Add(this.lblZ);
            this.Controls.Add(this.lblY);
            this.Controls.Add(this.lblX);
            this.Name = "TridentJoystick";
            this.Size = new System.Drawing.Size(106, 95);
            this.ResumeLayout(false);
        }
        #endregion

        #region Joystick Operations
        /// <summary>
        /// Appends a timestamped entry and a separator line to TJoystick.log, creating the logs
        /// folder if needed; any failure is swallowed so logging never throws back into polling or
        /// InitJoystick.
        /// </summary>
        private void logError(string sError)
        {
            try
            {
                lock (this)
                {
                    if (Directory.Exists(Application.StartupPath + @"/logs").Equals(false))
                        Directory.CreateDirectory(Application.StartupPath + @"/logs");
                    FileInfo fi = new FileInfo(Application.StartupPath + @"/logs/TJoystick.log");
                    // Once the log passes 2,000,000 bytes it is copied over any previous
                    // TJoystick_old.log and then deleted, so the next write starts a fresh file
                    // and at most one older file is kept.
                    if ((fi.Exists.Equals(true)) && (fi.Length > 2000000))
                    {
                        File.Copy(fi.FullName, Application.StartupPath + @"/logs/TJoystick_old.log", true);
                        File.Delete(fi.FullName);
                    }
                    StreamWriter fw = new StreamWriter(fi.FullName, true);
                    fw.WriteLine(System.DateTime.Now + ";" + "Error: " + sError);
                    fw.WriteLine("*****");
                    fw.Close();

                }
            }
            catch { }
        }

        /// <summary>
        /// Returns false when no game controller is attached or any DirectInput call throws, in
        /// which case the exception is logged. ParentHandle is the window handle used for the
        /// cooperative level.
        /// </summary>
        public bool InitJoystick(IntPtr ParentHandle, int MinRange, int MaxRange)
        {
            try
            {
                Microsoft.DirectX.DirectInput.DeviceList deviceList = Microsoft.DirectX.DirectInput.Manager.GetDevices(Microsoft.DirectX.DirectInput.DeviceClass.GameControl,
                Microsoft.DirectX.DirectInput.EnumDevicesFlags.AttachedOnly);

                if (deviceList.Count <= 0)
                {
                    return false;
                }
                else
                {
                    // Only the first attached controller is used; the loop breaks after creating
                    // its device.
                    foreach (Microsoft.DirectX.DirectInput.DeviceInstance deviceInstance in deviceList)
                    {
                        // create the device
                        Joystick = new Microsoft.DirectX.DirectInput.Device(deviceInstance.InstanceGuid);
                        break;
                    }
                }

                if (null == Joystick)
                    return false;

                //set joystick datatype
                Joystick.SetDataFormat(Microsoft.DirectX.DirectInput.DeviceDataFormat.Joystick);

                // let us set the cooperative level. In our case we set it to NonExclusive and
                // Background.
                Joystick.SetCooperativeLevel(ParentHandle, ((Microsoft.DirectX.DirectInput.CooperativeLevelFlags.Background) | (Microsoft.DirectX.DirectInput.CooperativeLevelFlags.NonExclusive)));

                //set the range on the joystick
                if (MaxRange == 0)
                    MaxRange = 100;
                // Applies MinRange..MaxRange to each object whose id has the axis bit, so X, Y and
                // Z report in one common range. Only a MaxRange of 0 is replaced (by 100);
                // MinRange is used as given.
                foreach (Microsoft.DirectX.DirectInput.DeviceObjectInstance deviceObject in Joystick.Objects)
                {
                    if ((deviceObject.ObjectId & (int)Microsoft.DirectX.DirectInput.DeviceObjectTypeFlags.Axis) != 0)
                        Joystick.Properties.SetRange(Microsoft.DirectX.DirectInput.ParameterHow.ById,
                            deviceObject.ObjectId, new Microsoft.DirectX.DirectInput.InputRange(MinRange, MaxRange));
                }

                // Lets the very first button press after initialisation be reported.
                mPrevBtnReleased = true;
                return true;
            }
            catch (Exception ex)
            {
                logError(ex.ToString());
                return false;
            }
        }

        /// <summary>
        /// This method reads the current button states, the (x,y) coordinates of the joystick tip
        /// and whether or not the joystick has been moved (by y+x).
        /// </summary>
        private void PollJoystickForData()
        {
            // Without a device (InitJoystick not called, or no controller found) a tick does
            // nothing.
            if (null == Joystick)
            {
            }
            else
            {
                try
                {
                    // poll the device for info
                    Joystick.Poll();
                }
                catch (Microsoft.DirectX.DirectInput.InputException dex)
                {
                    // Not-acquired and input-lost errors are handled by acquiring the device, and
                    // since InitJoystick never calls Acquire, the first tick also takes this path.
                    // Other input errors from Poll are ignored and the state is still read. If
                    // acquiring fails, the tick ends with no events.
                    if (dex is Microsoft.DirectX.DirectInput.NotAcquiredException ||
                        dex is Microsoft.DirectX.DirectInput.InputLostException)
                    {
                        // Check to see if either the app
                        // needs to acquire the device, or
                        // if the app lost the device to another
                        // process.
                        try
                        {
                            // Acquire the device.
                            Joystick.Acquire();
                        }
                        catch (Microsoft.DirectX.DirectInput.InputException)
                        {
                            // Failed to acquire the device.
                            return;
                        }
                    }
                }
                try
                {
                    // getting joystick state.
                    state = Joystick.CurrentJoystickState;
                }
                catch (Microsoft.DirectX.DirectInput.InputException dexe)
                {
                    // A failed read leaves the previous poll's static state in place and skips
                    // every event check for this tick.
                    logError(dexe.ToString());
                    return;
                }
                try
                {
                    mButtons = state.GetButtons();
                    mSomeBtnPressed = false;

                    // Scans indexes 0 to Length-2 and stops at the first pressed one if the
                    // previous poll had no button down; with indexes 2 and 5 pressed after a
                    // release, only button 3 is reported.
                    for (int ir = 0; ir < mButtons.Length - 1; ir++)
                    {
                        if (mButtons[ir] != 0)
                        {
                            mSomeBtnPressed = true;
                            if (mPrevBtnReleased)
                            {
                                this.OnJoystickButtonClicked(ir + 1);
                                lblBtn.Text = "Button = " + (ir + 1);
                                break;
                            }//For buttons
                        }
                    }

                    // Records whether any scanned button was down this poll, so a new click needs
                    // at least one poll with none pressed.
                    if (mSomeBtnPressed == false)
                        mPrevBtnReleased = true;
                    else
                        mPrevBtnReleased = false;
                }//for try
                catch (Exception e)
                {
                    Debug.WriteLine("JS stack: " + e.StackTrace + " ; " + e.ToString());
                    logError(e.ToString());
                }

                try
                {
                    xVal = state.X;
                    yVal = state.Y;

                    // Any one of these tests sets the flag. The first is X outside 45..55 with Y
                    // strictly inside. Otherwise, unless the reading is exactly (50,50), the flag
                    // is set by Y outside with X strictly inside, by both outside, or by both axes
                    // moving at least 3 from the last reported position.
                    bRaiseJoystickMovedEvent = false;

                    //check only if x-Axis Val crosses the threshold
                    if (xVal < kMIN_X_VAL || xVal > kMAX_X_VAL)
                    {
                        if (yVal > kMIN_Y_VAL && yVal < kMAX_Y_VAL)
                        {
                            bRaiseJoystickMovedEvent = true;
                        }
                    }

                    if (!bRaiseJoystickMovedEvent)
                    {
                        // An exact centre reading skips every later test, including the noise
                        // filter, so returning to (50,50) raises no event.
                        if (xVal == kX_ORIGIN_VAL && yVal == kY_ORIGIN_VAL)
                        {
                            bRaiseJoystickMovedEvent = false;
                        }
                        else
                        {
                            //check only if y-Axis Val crosses the threshold
                            if (yVal < kMIN_Y_VAL || yVal > kMAX_Y_VAL)
                            {
                                // The bounds are strict: with X at exactly 45 or 55 and Y at 60,
                                // neither this test nor the both-outside test passes, so only the
                                // noise filter can raise the event.
                                if (xVal > kMIN_X_VAL && xVal < kMAX_X_VAL)
                                {
                                    bRaiseJoystickMovedEvent = true;
                                }
                            }
                            //both x-,y-Val are outside the threshold
                            if (xVal < kMIN_X_VAL || xVal > kMAX_X_VAL)
                            {
                                if (yVal < kMIN_Y_VAL || yVal > kMAX_Y_VAL)
                                {
                                    bRaiseJoystickMovedEvent = true;
                                }
                            }
                            //check whether there is xor or yor joystick-pull
                            //added to ensure that there is a last-moment change in reading
                            //also, put the noise-filter here

                            if ((xVal <= mPrevXVal - kNOISE_FILTER) || (xVal >= mPrevXVal + kNOISE_FILTER))
                            {
                                if ((yVal <= mPrevYVal - kNOISE_FILTER) || (yVal >= mPrevYVal + kNOISE_FILTER))
                                {
                                    bRaiseJoystickMovedEvent = true;
                                }
                            }
                        }
                    }

                    if (bRaiseJoystickMovedEvent)
                    {
                        this.OnJoystickMoved(xVal, yVal);
                        // The previous position is updated only when an event is raised, so slow
                        // drift builds up until it reaches 3 on both axes.
                        mPrevXVal = xVal;
                        mPrevYVal = yVal;
                        lblX.Text = "X = " + xVal.ToString();
                        lblY.Text = "Y = " + yVal.ToString();
                    }
                }//for try
                catch (Exception e)
                {
                    Debug.WriteLine("JS stack: " + e.StackTrace + " ; " + e.ToString());
                    logError(e.ToString());
                }

                try
                {
                    // Z has no edge detection or noise filter: while the handle stays outside
                    // 40..60 the rotated event fires on every tick, and a reading back inside that
                    // range raises nothing and leaves the label at its last value.
                    zVal = state.Z;

                    //check only if z-Val crosses the threshold
                    if (zVal < kMIN_Z_VAL || zVal > kMAX_Z_VAL)
                    {
                        this.OnJoystickRotated(zVal);

                        lblZ.Text = "Z = " + zVal.ToString();
                    }
                }//for try
                catch (Exception e)
                {
                    Debug.WriteLine("JS stack: " + e.StackTrace + " ; " + e.ToString());
                    logError(e.StackTrace + "; " + e.ToString());
                }
            }//else null==Joystick
        }

        #endregion Joystick Operations

        #region Poll Timer
        /// <summary>
        /// Ticks come from a Windows Forms timer, so events and label updates run on the UI thread;
        /// ticks do nothing until InitJoystick has found a device.
        /// </summary>
        public void STARTPOLLINGJOYSTICK()
        {
            Timer_JoystickPoll.Start();
        }

        public void STOPPOLLINGJOYSTICK()
        {
            Timer_JoystickPoll.Stop();
        }

        /// <summary>
        /// Sets the tick period; the Windows Forms timer throws for values below 1 and defaults to
        /// 100 ms if this is never called.
        /// </summary>
        public void SETPOLLINGINTERVAL(int milliseconds)
        {
            Timer_JoystickPoll.Interval = milliseconds;
        }

        private void Timer_JoystickPoll_Tick(object sender, EventArgs e)
        {
            PollJoystickForData();
        }

        #endregion Poll Timer
    }
}
