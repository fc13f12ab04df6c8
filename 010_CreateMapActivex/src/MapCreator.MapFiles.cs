/*
 * Loads the device icon images, creates, opens and saves map files, and handles selecting and
 * dragging devices from the camera tree onto the map picture. New, open and save all go through
 * checkForSaveMap. It reads bSave as "unsaved changes" and may save or discard them; the caller
 * then checks bSave again to decide whether to go on. Saving writes a 100-byte text header
 * followed by the BinaryFormatter image of objMapColInfo, whose map list is refreshed from
 * htMapList first. Tree clicks and drags share CurrLabel, strCurrCamId and the cursor file fields
 * with the map picture's focus and drag handlers.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters;
using System.Runtime.Serialization.Formatters.Binary;
using System.IO;
using System.Text;
using LorlaTra;
using LorlaTra.CamData;
using LorlaTra.Map;
using System.Xml.Serialization;
 

namespace CreateMapActivex
{
    public partial class MapCreator : UserControl
    {
        #region Device_Image_Setting
        /// <summary>
        /// Each path is the startup folder, strCurrDeviceImgLib and the icon file joined with no
        /// separator added, so those fields must carry their own slashes. The first file that fails
        /// stops the loading. Icons loaded before it are kept, the remaining fields keep their
        /// earlier values, and one error box is shown.
        /// </summary>
        private void LoadDeviceImages()//added for defualt icon selection
        {
            try
            {
                this.imgNO_CAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefNO_CAMPath);
                this.imgN_CAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefN_CAMPath);
                this.imgNE_CAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefNE_CAMPath);
                this.imgE_CAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefE_CAMPath);
                this.imgSE_CAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefSE_CAMPath);
                this.imgS_CAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefS_CAMPath);
                this.imgSW_CAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefSW_CAMPath);
                this.imgW_CAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefW_CAMPath);
                this.imgNW_CAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefNW_CAMPath);

                this.imgN_ALERTCAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefN_ALERTCAMPath);
                this.imgNE_ALERTCAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefNE_ALERTCAMPath);
                this.imgE_ALERTCAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefE_ALERTCAMPath);
                this.imgSE_ALERTCAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefSE_ALERTCAMPath);
                this.imgS_ALERTCAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefS_ALERTCAMPath);
                this.imgSW_ALERTCAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefSW_ALERTCAMPath);
                this.imgW_ALERTCAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefW_ALERTCAMPath);
                this.imgNW_ALERTCAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefNW_ALERTCAMPath);

                // PTZ and door icons have no direction. The six door images are loaded only here,
                // because LoadCustomImages covers only the camera and PTZ icons.
                this.imgPTZCAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefPTZCAMPath);
                this.imgALERTPTZCAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefALERTPTZCAMPath);
                this.img_DOORLOCKED = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefDOORLOCKEDPath);
                this.img_DOORUNLOCKED = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefDOORUNLOCKEDPath);
                this.img_DOORRESET = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefDOORRESETPath);
                this.img_DOORLOCKEDALERT = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefDOORLOCKEDALERTPath);
                this.img_DOORUNLOCKEDALERT = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefDOORUNLOCKEDALERTPath);
                this.img_DOORDISABLED = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefDOORDISABLEDPATH);
            }
            catch
            {
                showError("Device Image Not Found in the Specified Path");
            }
        }

        /// <summary>
        /// Loads the custom camera icons; where a custom icon path is not set
        /// or the file does not exist, the default icon is loaded instead.
        /// </summary>
        private void LoadCustomImages()//added for defualt/custom icon selection
        {
            // A custom file that exists but cannot be read as an image throws rather than falling
            // back to the default. As in LoadDeviceImages, that one failure stops the remaining
            // icons and shows a single error.
            try
            {
                if ((strCustNO_CAMPath != null) && (File.Exists(strCustNO_CAMPath)))
                {
                    this.imgNO_CAMERA = Image.FromFile(strCustNO_CAMPath);
                }
                else
                {
                    this.imgNO_CAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefNO_CAMPath);
                }

                if ((strCustN_CAMPath != null) && (File.Exists(strCustN_CAMPath)))
                {
                    this.imgN_CAMERA = Image.FromFile(strCustN_CAMPath);
                }
                else
                {
                    this.imgN_CAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefN_CAMPath);
                }

                if ((strCustNE_CAMPath != null) && (File.Exists(strCustNE_CAMPath)))
                {
                    this.imgNE_CAMERA = Image.FromFile(strCustNE_CAMPath);
                }
                else
                {
                    this.imgNE_CAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefNE_CAMPath);
                }

                if ((strCustE_CAMPath != null) && (File.Exists(strCustE_CAMPath)))
                {
                    this.imgE_CAMERA = Image.FromFile(strCustE_CAMPath);
                }
                else
                {
                    this.imgE_CAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefE_CAMPath);
                }

                if ((strCustSE_CAMPath != null) && (File.Exists(strCustSE_CAMPath)))
                {
                    this.imgSE_CAMERA = Image.FromFile(strCustSE_CAMPath);
                }
                else
                {
                    this.imgSE_CAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefSE_CAMPath);
                }
                if ((strCustS_CAMPath != null) && (File.Exists(strCustS_CAMPath)))
                {
                    this.imgS_CAMERA = Image.FromFile(strCustS_CAMPath);
                }
                else
                {
                    this.imgS_CAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefS_CAMPath);
                }
                if ((strCustSW_CAMPath != null) && (File.Exists(strCustSW_CAMPath)))
                {
                    this.imgSW_CAMERA = Image.FromFile(strCustSW_CAMPath);
                }
                else
                {
                    this.imgSW_CAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefSW_CAMPath);
                }
                if ((strCustW_CAMPath != null) && (File.Exists(strCustW_CAMPath)))
                {
                    this.imgW_CAMERA = Image.FromFile(strCustW_CAMPath);
                }
                else
                {
                    this.imgW_CAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefW_CAMPath);
                }
                if ((strCustNW_CAMPath != null) && (File.Exists(strCustNW_CAMPath)))
                {
                    this.imgNW_CAMERA = Image.FromFile(strCustNW_CAMPath);
                }
                else
                {
                    this.imgNW_CAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefNW_CAMPath);
                }
                if ((strCustN_ALERTCAMPath != null) && (File.Exists(strCustN_ALERTCAMPath)))
                {
                    this.imgN_ALERTCAMERA = Image.FromFile(strCustN_ALERTCAMPath);
                }
                else
                {
                    this.imgN_ALERTCAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefN_ALERTCAMPath);
                }
                if ((strCustNE_ALERTCAMPath != null) && (File.Exists(strCustNE_ALERTCAMPath)))
                {
                    this.imgNE_ALERTCAMERA = Image.FromFile(strCustNE_ALERTCAMPath);
                }
                else
                {
                    this.imgNE_ALERTCAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefNE_ALERTCAMPath);
                }
                if ((strCustE_ALERTCAMPath != null) && (File.Exists(strCustE_ALERTCAMPath)))
                {
                    this.imgE_ALERTCAMERA = Image.FromFile(strCustE_ALERTCAMPath);
                }
                else
                {
                    this.imgE_ALERTCAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefE_ALERTCAMPath);
                }
                if ((strCustSE_ALERTCAMPath != null) && (File.Exists(strCustSE_ALERTCAMPath)))
                {
                    this.imgSE_ALERTCAMERA = Image.FromFile(strCustSE_ALERTCAMPath);
                }
                else
                {
                    this.imgSE_ALERTCAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefSE_ALERTCAMPath);
                }
                if ((strCustS_ALERTCAMPath != null) && (File.Exists(strCustS_ALERTCAMPath)))
                {
                    this.imgS_ALERTCAMERA = Image.FromFile(strCustS_ALERTCAMPath);
                }
                else
                {
                    this.imgS_ALERTCAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefS_ALERTCAMPath);
                }
                if ((strCustSW_ALERTCAMPath != null) && (File.Exists(strCustSW_ALERTCAMPath)))
                {
                    this.imgSW_ALERTCAMERA = Image.FromFile(strCustSW_ALERTCAMPath);
                }
                else
                {
                    this.imgSW_ALERTCAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefSW_ALERTCAMPath);
                }
                if ((strCustW_ALERTCAMPath != null) && (File.Exists(strCustW_ALERTCAMPath)))
                {
                    this.imgW_ALERTCAMERA = Image.FromFile(strCustW_ALERTCAMPath);
                }
                else
                {
                    this.imgW_ALERTCAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefW_ALERTCAMPath);
                }
                if ((strCustNW_ALERTCAMPath != null) && (File.Exists(strCustNW_ALERTCAMPath)))
                {
                    this.imgNW_ALERTCAMERA = Image.FromFile(strCustNW_ALERTCAMPath);
                }
                else
                {
                    this.imgNW_ALERTCAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefNW_ALERTCAMPath);
                }
                if ((strCustPTZCAMPath != null) && (File.Exists(strCustPTZCAMPath)))
                {
                    this.imgPTZCAMERA = Image.FromFile(strCustPTZCAMPath);
                }
                else
                {
                    this.imgPTZCAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefPTZCAMPath);
                }
                if ((strCustALERTPTZCAMPath != null) && (File.Exists(strCustALERTPTZCAMPath)))
                {
                    this.imgALERTPTZCAMERA = Image.FromFile(strCustALERTPTZCAMPath);
                }
                else
                {
                    this.imgALERTPTZCAMERA = Image.FromFile(Application.StartupPath + strCurrDeviceImgLib + strDefALERTPTZCAMPath);
                }
            }
            catch
            {
                showError("Device Image Not Found in the Specified Path");
            }
        }
        #endregion Device_Image_Setting

        #region File Functions
        /// <summary>
        /// Creates New Map
        /// </summary>
        private void btnNewMap_Click(object sender, EventArgs e)
        {
            newMap();
            // This event is raised even when newMap stopped early because the user cancelled the
            // save prompt or the picture dialog.
            OnNewMapClicked();
        }

        /// <summary>
        /// Creates New Map
        /// </summary>
        public void newMap()
        {
            // checkForSaveMap leaves bSave true when the user cancels the prompt or the save
            // fails, and then no new map is made. With no unsaved changes it does nothing, and the
            // new map goes ahead.
            checkForSaveMap();
            if (bSave == false)//save the my maps before a new map
            {
                // Cancelling the picture dialog returns null and leaves the current map untouched.
                System.Drawing.Image loImage = getImageFileInput("Select a Picture  to Assign Cameras");
                if (loImage != null)
                {
                    // Every per-map collection is replaced, so the previous collection, its maps,
                    // its device labels and its tree nodes are dropped. bSave is then set to true
                    // because the new map has not been written yet.
                    objMapColInfo = new MapCollectionInfo();
                    htMapList = new Hashtable();
                    objMapInfo = null;
                    picMap.Controls.Clear();
                    treeViewMapList.ZTreeView1.Nodes.Clear();
                    objMapInfo = new MapInfo();
                    slLabelList = null;
                    slAssignedDevices = new SortedList();//store all the cameras assigned to the current map
                    slAssignedMapLinks = new SortedList();//store all the map links assigned to the current map
                    alCameraIdList = new ArrayList();//stores all the cameras that is available for the current map
                    // bNewMap makes the next save go through saveAsMap, so the user picks a file
                    // name.
                    bNewMap = true;
                    bSave = true;
                    picMap.Image = loImage;
                    objMapInfo.setMap(picMap.Image);
                    cmbCameras.Items.Clear();
                    txtMapName.Text = "Untitled";
                    sMapFileName = txtMapName.Text;
                    // The map id is a random non-negative int as text, for example "12345". It
                    // keys htMapList, becomes the collection's main map id, and is both the key
                    // and the tag of the single root tree node.
                    Random Instance = new Random();
                    objMapInfo.setMapIdentifier(Instance.Next().ToString());
                    htMapList.Add(objMapInfo.getMapIdentifier(), objMapInfo);
                    objMapColInfo.setMainMapId(objMapInfo.getMapIdentifier());
                    objMapInfo.setMapCaption(txtMapName.Text);
                    ZTreeViewControl.ZTreeNode loNode = new ZTreeViewControl.ZTreeNode(objMapInfo.getMapCaption());
                    loNode.NodeKey = objMapInfo.getMapIdentifier();
                    loNode.Tag = objMapInfo.getMapIdentifier();
                    treeViewMapList.ZTreeView1.Nodes.Add(loNode);
                    objMapInfo.setDevices(slAssignedDevices);
                    objMapInfo.setMapLinks(slAssignedMapLinks);
                }
            }
        }

        /// <summary>
        ///  Displays the dialog to get input from user and get the image file selected
        /// </summary>
        private Image getImageFileInput(string Title)
        {
            // The dialog stream only proves the file can be opened. The image is then read again
            // through Image.FromFile, which holds the file open while the image lives, and the
            // stream is closed in finally. Cancel, a failed open or any error returns null. Errors
            // go only to the log, through the two-argument showError.
            Stream myStream = null;
            try
            {
                openFileDialog1.Title = Title;
                openFileDialog1.Filter = "Image Files(*.BMP;*.JPG;*.GIF,*.PNG)|*.BMP;*.JPG;*.GIF;*.PNG";
                if (openFileDialog1.ShowDialog() == DialogResult.OK)
                {
                    if ((myStream = openFileDialog1.OpenFile()) != null)
                    {
                        return (Image.FromFile(openFileDialog1.FileName));
                    }
                }
            }
            catch (Exception ex)
            {
                showError("getImageFileInput", ex);
            }
            finally
            {
                if (myStream != null)
                {
                    myStream.Close();
                }
            }
            return null;
        }

        private void btnEditMap_Click(object sender, EventArgs e)
        {
            // OnLoadMapClicked fires whether or not a map was actually opened.
            LoadMap();
            OnLoadMapClicked();
        }

        /// <summary>
        /// Does nothing when bSave is false. Yes saves, through saveAsMap for a map never saved and
        /// otherwise to sMapFileName, and bSave turns false only if that save succeeds. No marks
        /// the map as saved, so the changes are discarded. Cancel leaves bSave true, which callers
        /// read as "stop".
        /// </summary>
        private void checkForSaveMap()
        {
            if (bSave == true)//true: the map has unsaved changes
            {
                DialogResult loResult = showSaveQueryBox();
                if (loResult == DialogResult.Yes)
                {
                    if (bNewMap.Equals(true))
                    {
                        saveAsMap();
                    }
                    else
                    {
                        saveMap(sMapFileName);
                    }
                }
                else if (loResult == DialogResult.No)
                {
                    setMapSave(false);
                }
                else
                {
                    return;
                }
            }
        }
        public void LoadMap()
        {
            // In reader mode there is no save prompt and the dialog always opens. Otherwise it
            // opens only when no unsaved changes remain after checkForSaveMap.
            if (IsMapReader.Equals(false))
                checkForSaveMap();
            if (IsMapReader || !bSave)
            {
                OpenFileDialog popenFileDialog1 = new OpenFileDialog();
                popenFileDialog1.Title = (IsMapReader ? "Select the Map for Loading"
                                                           : "Select the Map for Editing");
                popenFileDialog1.Filter = "Renvenor Map File (*." + FILEXTN + ")|*." + FILEXTN;

                if (popenFileDialog1.ShowDialog() == DialogResult.OK)
                {
                    // bNewMap is cleared so that a later save writes back to this file without
                    // asking for a name.
                    bNewMap = false;
                    sMapFileName = popenFileDialog1.FileName;
                    Stream myStream = null;
                    // The file is opened for reading with ReadWrite sharing only as a check and is
                    // closed at once. setMapInfo runs only after that open succeeds.
                    myStream = File.Open(sMapFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
                    if (myStream != null)
                    {
                        myStream.Close();
                        setMapInfo();
                    }
                }
            }
        }

        /// <summary>
        /// Saves the current map(Picture with set of cameras)
        /// </summary>
        private void btnSaveMap_Click(object sender, EventArgs e)
        {
            // A map never saved goes through saveAsMap to pick a file. OnSaveMapClicked fires only
            // when bSave is false afterwards, meaning no unsaved changes remain.
            if (bNewMap.Equals(true))
            {
                saveAsMap();
            }
            else
            {
                saveMap(sMapFileName);
            }
            if (bSave.Equals(false))
            {
                OnSaveMapClicked();
            }
        }
        /// <summary>
        /// Asks for a file name and saves the map to it
        /// </summary>
       public void saveAsMap()
        {
            try
            {
                // Nothing is saved without a map picture.
                if (picMap.Image != null)
                {
                    SaveFileDialog psaveFileDialog = new SaveFileDialog();
                    psaveFileDialog.Title = "Specify a File Name to Save Map";
                    psaveFileDialog.AddExtension = true;
                    psaveFileDialog.Filter = "Renvenor Map File (*." + FILEXTN + ")|*." + FILEXTN;
                    psaveFileDialog.DefaultExt = FILEXTN;
                    // The dialog is prefilled with the current name, which is "Untitled" for a map
                    // made by newMap.
                    psaveFileDialog.FileName = sMapFileName;
                    if (psaveFileDialog.ShowDialog() == DialogResult.OK)
                    {
                        // sMapFileName changes only when saveMap reports success, so a failed save
                        // keeps the old name.
                        if (saveMap(psaveFileDialog.FileName).Equals(true))
                        {
                            sMapFileName = psaveFileDialog.FileName;
                        }
                    }
                }
                else
                {
                    showError("Cannot Save, Picture/Map not Loaded");
                }
            }
            catch (Exception ex)
            {
                showError("saveMap", ex);
            }
        }
       /// <summary>
       /// Returns true only after the whole file is written, and only then are bSave and bNewMap
       /// cleared. A null or empty name returns false with no message. A missing picture shows an
       /// error. Any exception is logged without a dialog and returns false.
       /// </summary>
       public bool saveMap(string psFileName)
       {
           MemoryStream ms = new MemoryStream();
            try
            {
                if (picMap.Image != null)
                {
                    if ((psFileName != null) && (psFileName != ""))//checking empty as well
                    {
                        // FileMode.Create truncates an existing file before anything is written to
                        // it.
                        Stream localStream = File.Open(psFileName, FileMode.Create, FileAccess.Write);
                        IFormatter formatter = new BinaryFormatter();
                        // The collection's map list is refreshed from htMapList just before
                        // serializing, so maps added since the last save are included.
                        objMapColInfo.setMapList(htMapList);
                        formatter.Serialize(ms, objMapColInfo);//store the model into memory  
                        // Serialize leaves the memory stream at its end. Without this rewind,
                        // ReadFully would read nothing and only the header would reach the file.
                        ms.Seek(0, SeekOrigin.Begin);
                        Byte[] beg = new Byte[100];
                        string s1 = "MivibexClassLibrary:Version:2.1.0:";
                        // The header is this text in the system default encoding, padded with
                        // spaces to 100 bytes: 34 text bytes plus 66 spaces. The serialized data
                        // therefore starts at offset 100. A header longer than 100 bytes would get
                        // no padding and would push the data past that offset.
                        beg = Encoding.Default.GetBytes(s1);
                        localStream.Write(beg, 0, beg.Length);
                        int i = beg.Length;
                        for (; i < 100; i++)
                        {
                            localStream.WriteByte((byte)' ');
                        }
                        // With an initial length of 0, ReadFully starts from a 32 KB buffer, and
                        // the array it returns holds only the bytes actually read.
                        byte[] buffer = ReadFully(ms, 0);//read from the memory stream
                        localStream.Write(buffer, 0, buffer.Length);

                        ms.Close();
                        localStream.Close();
                        showMessageBox("Saved Map and Assigned Device Locations");
                        bSave = false;
                        bNewMap = false;
                        return true;
                    }
                }
                else
                {
                    showError("Cannot Save, Picture/Map not Loaded");
                }
                return false;
            }
            catch (Exception ex)
            {
                showError("saveMap", ex);
                return false;
            }
        }
        /// <summary>
        /// Reads from the stream's current position to its end into one array. Example with 40000
        /// bytes left: the 32768-byte buffer fills, ReadByte finds more, and the buffer doubles to
        /// 65536 with that byte at index 32768. Further reads bring read to 40000, Read returns 0,
        /// and a 40000-byte copy is returned. A stream of exactly the buffer size returns the
        /// buffer itself, and an empty stream returns an empty array.
        /// </summary>
        static byte[] ReadFully(Stream stream, int initialLength)
        {
            // If we've been passed an unhelpful initial length, just
            // use 32K.
            if (initialLength < 1)
            {
                initialLength = 32768;
            }

            byte[] buffer = new byte[initialLength];
            int read = 0;

            int chunk;
            while ((chunk = stream.Read(buffer, read, buffer.Length - read)) > 0)
            {
                read += chunk;

                // If we've reached the end of our buffer, check to see if there's
                // any more information
                if (read == buffer.Length)
                {
                    int nextByte = stream.ReadByte();

                    // End of stream? If so, we're done
                    if (nextByte == -1)
                    {
                        return buffer;
                    }

                    // Nope. Resize the buffer, put in the byte we've just
                    // read, and continue
                    byte[] newBuffer = new byte[buffer.Length * 2];
                    Array.Copy(buffer, newBuffer, buffer.Length);
                    // The probe byte has already been taken off the stream, so it must be stored
                    // at index read and counted before the next Read continues after it.
                    newBuffer[read] = (byte)nextByte;
                    buffer = newBuffer;
                    read++;
                }
            }//while
            // Buffer is now too big. Shrink it.

            byte[] ret = new byte[read];
            Array.Copy(buffer, ret, read);
            return ret;
        }

        /// <summary>
        /// Reads of map files (.TMF, also the old 2.0 format) admit only the types a map holds: the map
        /// classes of both formats, their devices, the map picture, and the Hashtable and SortedLists that
        /// hold them with what a SortedList keeps (its comparer, key and value lists); a file that names
        /// any other type is refused as not a map.
        /// </summary>
        private sealed class MapFileBinder : SerializationBinder
        {
            /// <summary>
            /// Both sets of map classes share simple names and are told apart only by full name.
            /// SortedList's private KeyList and ValueList types are fetched by reflection because
            /// they cannot be named in code.
            /// </summary>
            private static readonly Type[] arrMapTypes = {
                typeof(MapCollectionInfo), typeof(MapInfo), typeof(MapLinkInfo), typeof(CameraInfo), typeof(DoorReaderInfo),
                typeof(Mivibex.Lib.Map.MapCollectionInfo), typeof(Mivibex.Lib.Map.MapInfo), typeof(Mivibex.Lib.Map.MapLinkInfo),
                typeof(Mivibex.Lib.CamData.CameraInfo), typeof(Bitmap), typeof(System.Drawing.Imaging.Metafile),
                typeof(Hashtable), typeof(SortedList), typeof(SortedList).GetNestedType("KeyList", System.Reflection.BindingFlags.NonPublic),
                typeof(SortedList).GetNestedType("ValueList", System.Reflection.BindingFlags.NonPublic), typeof(Comparer),
                typeof(System.Globalization.CompareInfo), typeof(System.Globalization.SortVersion), typeof(Guid) };

            /// <summary>
            /// Matches on the type's full name alone and ignores assemblyName, so a listed type
            /// binds to the loaded assembly whatever assembly the stream names. The first unlisted
            /// name throws SerializationException and stops the whole read.
            /// </summary>
            public override Type BindToType(string assemblyName, string typeName)
            {
                foreach (Type objType in arrMapTypes)
                {
                    if (objType.FullName == typeName)
                        return objType;
                }
                throw new SerializationException("Not a map file type: " + typeName);
            }
        }

        #endregion File Functions

        #region Camera Tree View Funtions
        private void treeCamera_Click(object sender, EventArgs e)
        {
            // treeCamera_AfterSelect acts only while this flag is set and clears it, so a
            // selection change with no click is ignored.
            btreeCameraClicked = true;
        }

        private void treeCamera_AfterSelect(object sender, TreeViewEventArgs e)
        {
            if (btreeCameraClicked.Equals(true))//***** if click is over node,not outside a node
            {
                btreeCameraClicked = false;
                // A node without a Tag is skipped. A tagged node is cast to DeviceInfo.
                if (treeCamera.SelectedNode.Tag != null)
                {
                    DeviceInfo objCamDet = (DeviceInfo)treeCamera.SelectedNode.Tag;
                    // Only cameras are handled. Outside reader mode, the matching combo entry is
                    // selected. In reader mode, with an empty combo, or when the id is not found,
                    // setCurrentCamera is called directly.
                    if (objCamDet.GetDeviceType().Equals(DeviceType.Camera))
                    {
                        int loIndex = -1;
                        if ((IsMapReader.Equals(false)) && (cmbCameras.Items.Count > 0))
                        {
                            // The position comes from alCameraIdList but is used as an index into
                            // cmbCameras, so the two must list ids in the same order.
                            loIndex = findCameraIndex(objCamDet.getDeviceId());
                            if (loIndex != -1)
                            {
                                cmbCameras.SelectedIndex = loIndex;
                            }
                        }
                        if (loIndex == -1)
                        {
                            setCurrentCamera(objCamDet.getDeviceId());
                        }
                    }
                }
            }
        }

        private void treeCamera_DoubleClick(object sender, EventArgs e)
        {
            playLiveVideo();
        }

        /// <summary>
        /// This function to set the help on cursor to diffrent kind of device
        /// </summary>
        private void treeCamera_ItemDrag(object sender, ItemDragEventArgs e)
        {
            // The dragged node is selected first so that SelectedNode refers to it in the checks
            // below.
            treeCamera.SelectedNode = (TreeNode)e.Item;
            if (IsMapReader.Equals(false))
            {
                // Root nodes have no Parent and cannot be dragged. A child node whose Tag is null
                // is ignored.
                if (treeCamera.SelectedNode.Parent != null)
                {
                    DeviceInfo objCamDet = (DeviceInfo)treeCamera.SelectedNode.Tag;
                    if (objCamDet != null)
                    {
                        // slAssignedDevices is keyed by device id, and a null list lets any device
                        // be dragged. A device already on the map is not dragged again. Instead
                        // the combo is set to CurrLabel's id, and a -1 from findCameraIndex clears
                        // the combo selection.
                        if ((slAssignedDevices == null) || (slAssignedDevices.IndexOfKey(objCamDet.getDeviceId()) == -1))//Reporter Mode or Device has not been Asssigned already
                        {
                            if (objCamDet.GetDeviceType().Equals(DeviceType.Camera))
                            {
                                // The cursor file is chosen by device type. Any other type keeps
                                // the cursor file set earlier, and the drag still starts.
                                treeCamera.CURSOR_FILE = Application.StartupPath + strCursorIconPath + strCursorCamera;
                            }
                            else if (objCamDet.GetDeviceType().Equals(DeviceType.DoorReader))
                            {
                                treeCamera.CURSOR_FILE = Application.StartupPath + strCursorIconPath + strCursorDoorReader;
                            }
                            treeCamera.DoDragDrop(e.Item, DragDropEffects.Move);
                        }
                        else
                        {
                            showMessageBox("Device Already Added to the Map");
                            if (CurrLabel != null)
                            {
                                cmbCameras.SelectedIndex = findCameraIndex(CurrLabel.AccessibleDescription);
                            }
                        }
                    }
                }
            }
            else
            {
                showMessageBox(ERR_READERMODE);
            }
        }
        #endregion Camera View Funtions
        /// <summary>
        /// A null id does nothing, and the id is stored even when slLabelList is null. If a label
        /// exists for the id, it becomes CurrLabel and takes focus. Otherwise the map picture takes
        /// focus, and picMap_GotFocus then resets the colours of the previous CurrLabel, which
        /// stays current.
        /// </summary>
        public void setCurrentCamera(string psCamId)
        {
            if (psCamId != null)
            {
                strCurrCamId = psCamId;//store the current camera clicked in tree view
                if (slLabelList != null)
                {
                    if (slLabelList[psCamId] != null)
                    {
                        CurrLabel = (Label)slLabelList[psCamId];
                        CurrLabel.Focus();
                    }
                    else
                    {
                        picMap.Focus();
                    }
                }
            }
        }

        private void picMap_Click(object sender, EventArgs e)
        {
            closeSpotWindow();
        }

        private void picMap_GotFocus(object sender, EventArgs e)
        {
            // Moving focus to the map removes the highlight from the current label by restoring a
            // transparent back colour and black text. CurrLabel itself is not cleared.
            if (CurrLabel != null)
            {
                CurrLabel.BackColor = System.Drawing.Color.Transparent;
                CurrLabel.ForeColor = System.Drawing.Color.Black;
            }
        }

        private void picMap_DragEnter(object sender, DragEventArgs e)
        {
            // The drop effect is always Move. The cursor file follows CurrLabel's device type
            // rather than the dragged data, and cameraDrag_GiveFeedback uses it during the drag.
            e.Effect = DragDropEffects.Move;
            if (CurrLabel != null)
            {
                DeviceInfo objCamDet = (DeviceInfo)CurrLabel.Tag;
                if (objCamDet != null)
                {
                    if (objCamDet.GetDeviceType() == DeviceType.Camera)
                    {
                        CAM_DRAG_CURSOR_FILE = Application.StartupPath + strCursorIconPath + strCursorCamera;
                    }
                    else if (objCamDet.GetDeviceType() == DeviceType.DoorReader)
                    {
                        CAM_DRAG_CURSOR_FILE = Application.StartupPath + strCursorIconPath + strCursorDoorReader;
                    }
                }
            }
        }
    }//class
}//namespace
